' Holds the inputs and the results of one bevel gear pair calculation: the design inputs for the
' pinion (suffix P) and the gear (suffix G), plus slots for geometry, forces, rating factors,
' tolerances and strength results. Init runs from the constructor and fills the inputs with a
' default design, converting every angle to radians. Input properties check ranges in their
' setters. A rejected number is dropped silently and the old value stays, so callers get no error.
' Result properties store whatever is assigned without checks, and read as zero (or False) until
' something writes them.
Option Explicit On
Option Strict On

Imports SEERCommon

Namespace BevelGear
	''' <summary>
	''' The class does no calculation of its own. Every field is an instance field, so separate
	''' instances never share inputs or results.
	''' </summary>
	Public Class SEERBevelGear
		''' <summary>
		''' Hand of the spiral, stored as 0 or 1. Init picks gearLeft as the default.
		''' </summary>
		Public Enum gearDirection
			gearLeft = 0
			gearRight = 1
		End Enum

#Region "Private Member Variables Procedures"
		'入力項目 = input items
        Private mUOM As New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
		''' <summary>
		''' This field initializer runs before the constructor body, so the object already exists
		''' when Init sets its DistributionCorrection.
		''' </summary>
		Private mGuide As New SEERBevelGuide
		''' <summary>
		''' The ratio is kept at 1 or more. The setter rejects anything below 1, so a reduction is
		''' given as, for example, 3.0 and not 0.333.
		''' </summary>
		Private mDesiredGearRatio As Double
		''' <summary>
		''' The angle inputs on this line and the next two are in radians. Init converts degrees
		''' with degree/180*π, and the setters' bounds are written the same way, so callers must
		''' pass radians too.
		''' </summary>
		Private mPressureAngle As Double
		Private mSpiralAngle As Double
		Private mShaftAngle As Double
		''' <summary>
		''' Init sets 0.003. The setter only enforces a lower bound of 0.001.
		''' </summary>
		Private mModule As Double
		Private mDirection As SEERBevelGear.gearDirection
		Private mToothThicknessModificationCoefficient As Double
		''' <summary>
		''' Short in the range 1 to 12, enforced by the setter. Init starts at 1.
		''' </summary>
		Private mPrecisionSpecification As Short
		Private mTotalUnitCorrection As Double
		Private mApplicationFactor As Double
		Private mDurability As Double
		Private mRoughnessFactorI As Double
		''' <summary>
		''' Whole-number tooth counts. The setters accept only positive values, so a count can never
		''' become zero or negative after construction.
		''' </summary>
		Private mNumberOfTeethP As Long
		Private mNumberOfTeethG As Long
		Private mMountingHoleDiameterP As Double
		Private mMountingHoleDiameterG As Double
		''' <summary>
		''' Init gives a default only to the pinion width. mFaceWidthG stays 0 until FaceWidthG is
		''' assigned.
		''' </summary>
		Private mFaceWidthP As Double
		Private mFaceWidthG As Double
		Private mUnitCorrectionP As Double
		Private mUnitCorrectionG As Double
		Private mPowerP As Double
		Private mPowerG As Double
		Private mEffeciencyP As Double
		Private mSpeedP As Double
		Private mSpeedG As Double
		Private mTorqueP As Double
		Private mTorqueG As Double
		''' <summary>
		''' Neither Init nor any setter in this class writes this field, so it stays 0.
		''' </summary>
		Private mAdvancedRoughnessFactor As Double
		''' <summary>
		''' The four Advanced size factors are not set by Init and have unchecked setters. They read
		''' 0 until a caller assigns them.
		''' </summary>
		Private mAdvancedSizeFactorContactP As Double
		Private mAdvancedSizeFactorContactG As Double
		Private mAdvancedSizeFactorBendingP As Double
		Private mAdvancedSizeFactorBendingG As Double
		''' <summary>
		''' The four allowable stresses accept any finite positive value. Init gives both contact
		''' limits 1140, and gives the two bending limits different values: 605 and 390.
		''' </summary>
		Private mContactStress1 As Double   '許容接触応力[MPa]
		Private mContactStress2 As Double   '許容接触応力[MPa]
		Private mBendingStress1 As Double   '許容曲げ応力[MPa]
		Private mBendingStress2 As Double   '許容曲げ応力[MPa]
		'計算結果項目 = calc result items
		Private mAllowableBendingLoadP As Double       '許容曲げ荷重[N]
		Private mAllowableBendingLoadG As Double       '許容曲げ荷重[N]
		Private mSafetyFactorBendingP As Double    '曲げ安全率[]
		Private mSafetyFactorBendingG As Double    '曲げ安全率[]
		Private mAllowablePittingLoadP As Double   '接触許容荷重[N]
		Private mAllowablePittingLoadG As Double   '接触許容荷重[N]
		Private mSafetyFactorPittingP As Double    '接触安全率[]
		Private mSafetyFactorPittingG As Double    '接触安全率[]
		Private mContactStress1Result As Double   '応力結果[MPa]
		Private mContactStress2Result As Double   '応力結果[MPa]
		Private mBendingStress1Result As Double   '応力結果[MPa]
		Private mBendingStress2Result As Double   '応力結果[MPa]
		''' <summary>
		''' Boolean, so it reads False on a fresh instance until a result is stored.
		''' </summary>
		Private mStrengthCheck As Boolean        '強度判定結果

		''' <summary>
		''' The four force components are stored independently. Nothing here keeps them consistent
		''' with each other.
		''' </summary>
		Private mTangentialForce As Double		'接線荷重
		Private mRadialForce As Double			'ラジアル荷重
		Private mAxialForce As Double			'軸方向荷重
		Private mNormalForce As Double			'法線荷重
		Private mCircumferentialVelocity As Double   '周速度
		Private mResonanceSpeed As Double            'ねじれ固有振動数での線速度
		''' <summary>
		''' Each diameter pair below has one slot for the pinion and one for the gear, written and
		''' read separately.
		''' </summary>
		Private mBaseDiameterP As Double		    '基準円直径 基準円錐外端
		Private mBaseDiameterG As Double		    '基準円直径 基準円錐外端
		Private mOutsideDiameterP As Double			'歯先外径
		Private mOutsideDiameterG As Double			'歯先外径
		Private mPitchDiameterP As Double			'基準ピッチ円直径
		Private mPitchDiameterG As Double			'基準ピッチ円直径
		Private mWorkPitchDiameterP As Double		'歯面位置円直径
		Private mWorkPitchDiameterG As Double		'歯面位置円直径
		Private mRootDiameterP As Double			'歯元位置円直径
		Private mRootDiameterG As Double			'歯元位置円直径
		Private mChordalThicknessP As Double		'弓歯厚
		Private mChordalThicknessG As Double		'弓歯厚
		Private mChordLengthP As Double				'歯厚測定位置
		Private mChordLengthG As Double				'歯厚測定位置
		Private mToothThicknessP As Double			'またぎ歯厚
		Private mToothThicknessG As Double			'またぎ歯厚
		Private mComparativeNumOfTeethP As Double	'比較歯数
		Private mComparativeNumOfTeethG As Double	'比較歯数
		Private mEquivalentNumOfTeethP As Double	'相当歯数
		Private mEquivalentNumOfTeethG As Double	'相当歯数
		''' <summary>
		''' This result, like the other single values in this block, has one slot shared by the pair
		''' and not one per gear.
		''' </summary>
		Private mNormalPressureAngle As Double		'歯直角圧力角
		Private mNormalModuleMiddlePlane As Double 	'中間平面圧力角
		Private mTanOperatingPressureAngleP As Double '噛合圧力角
		Private mBaseSpiralAngleP As Double			'基_ねじれ角
		Private mVirtualCenterDistance As Double	'転位噛合中心距離
		Private mTanModuleP As Double 				'歯直角モジュール
		Private mCircularPitchP As Double			'円ピッチ
		Private mTanCircularPitchP As Double		'歯直角円ピッチ
		Private mBaseCircularPitchP As Double		'基礎円ピッチ
		Private mVirtualGearRatio As Double			'換算速度比
		Private mFaceWidthRatioResultP As Double	'歯幅／直径比
		Private mFaceWidthRatioResultG As Double	'歯幅／直径比
		Private mTransverseContactRatioP As Double	'正面かみあい率
		Private mOverlapRatio As Double				'オーバーラップ率
		Private mModifiedContactRatio As Double 	'修正接触率
		''' <summary>
		''' These display copies are separate from the mPowerP, mSpeedP and mTorqueP inputs. Writing
		''' one side never changes the other.
		''' </summary>
		Private mPowerResultP As Double				'動力の結果表示
		Private mPowerResultG As Double				'動力の結果表示
		Private mSpeedResultP As Double				'回転数の結果表示
		Private mSpeedResultG As Double				'回転数の結果表示
		Private mTorqueResultP As Double			'トルクの結果表示
		Private mTorqueResultG As Double			'トルクの結果表示
		Private mUnitCorrectionResultP As Double	'単位当たりの轍り係数の結果表示
		Private mUnitCorrectionResultG As Double	'単位当たりの轍り係数の結果表示
		''' <summary>
		''' Rating factors come as pinion/gear pairs wherever the two members can differ. Single
		''' fields hold values common to the mesh.
		''' </summary>
		Private mDynaFactorP As Double          '動荷重係数ピニオン
		Private mDynaFactorG As Double          '動荷重係数ギヤ
		Private mFaceLoadFactorP As Double      '歯面荷重分布係数ピニオン
		Private mFaceLoadFactorG As Double      '歯面荷重分布係数ギヤ
		Private mTransverseLoadFactorP As Double         '正面荷重分布係数ピニオン
		Private mTransverseLoadFactorG As Double         '正面荷重分布係数ギヤ
		Private mMidZoneFactorP As Double        '中間域係数ピニオン
		Private mMidZoneFactorG As Double        '中間域係数ギヤ
		Private mLoadSharingFactor As Double     '荷重分担係数
		Private mElasticityFactor As Double      '弾性係数
		Private mZoneFactor As Double          'ゾーン係数
		Private mBevelGearFactor As Double      '傘歯車係数
		Private mRoughnessFactor As Double      '表面粗さ係数
		Private mLubricantFactor As Double      '潤滑剤係数
		Private mVelocityFactor As Double       '速度係数
		Private mSpiralAngleFactorContact As Double  'ねじれ角係数
		Private mWorkHardenFactor As Double      '加工硬化係数
		Private mLifeFactorContactP As Double   '寿命係数ピニオン
		Private mLifeFactorContactG As Double   '寿命係数ギヤ
		Private mFormFactorP As Double          '歯形係数ピニオン
		Private mFormFactorG As Double          '歯形係数ギヤ
		Private mStressCorrectFactorP As Double 　　'応力修正係数ピニオン
		Private mStressCorrectFactorG As Double         '応力修正係数ギヤ
		Private mSpiralAngleFactorBending As Double  'ねじれ角係数
		Private mContactRatioFactorBending As Double 'かみ合い率係数
		Private mLifeFactorBendingP As Double    '　寿命係数ピニオン
		Private mLifeFactorBendingG As Double    '　寿命係数ギヤ
		Private mNotchFactorP As Double        'ノッチ係数ピニオン
		Private mNotchFactorG As Double        'ノッチ係数ギヤ
		Private mSizeFactorP As Double    '　寸法係数ピニオン
		Private mSizeFactorG As Double    '　寸法係数ギヤ
		''' <summary>
		''' Tolerance limits are plain stored numbers with unchecked setters.
		''' </summary>
		Private mLmtDeviationSpiralAngle As Double   'ねじれ角偏差限界値
		Private mLmtDeviationSpiralAngleFx As Double 'ねじれ角偏差Fx
		Private mLmtDeviationSpiralAngleFy As Double 'ねじれ角偏差Fy
		Private mCircumRunOutP As Double       '半径方向振れ
		Private mCircumRunOutG As Double       '半径方向振れ
		Private mLmtDeviationAxialPitchP As Double 'ピッチ偏差
		Private mLmtDeviationAxialPitchG As Double 'ピッチ偏差
		Private mLmtDeviationBasicPitchP As Double '基礎ピッチ偏差
		Private mLmtDeviationBasicPitchG As Double '基礎ピッチ偏差
		Private mFaceWidthResultP As Double    '歯幅の結果
		Private mFaceWidthResultG As Double    '歯幅の結果

		''' <summary>
		''' Only New calls this in the class shown, so every new instance starts from these values.
		''' Fields it skips, such as mFaceWidthG, mToothThicknessModificationCoefficient and the
		''' Advanced factors, keep their zero default.
		''' </summary>
		Private Sub Init()
			' This acts on the Guide object made by the field initializer. If Guide is later
			' replaced, this setting goes with the old object.
			mGuide.DistributionCorrection = SEERBevelGuide.BevelDistributionCorrection.Design '歯面荷重分布係数のタイプを設計重視にしておく
			mDesiredGearRatio = 1.0
			' 20 degrees becomes 20/180×π ≈ 0.3491 rad. That lies inside the PressureAngle
			' setter's range, whose lower bound is 10° ≈ 0.1745 rad.
			mPressureAngle = 20 / 180 * Math.PI
			' Zero spiral angle. The SpiralAngle setter's lower bound is inclusive, so a caller
			' can set 0 again later.
			mSpiralAngle = 0 / 180 * Math.PI
			mModule = 0.003
			mDirection = SEERBevelGear.gearDirection.gearLeft
			mTotalUnitCorrection = 0
			mApplicationFactor = 1.2
			' 90 degrees becomes π/2 ≈ 1.5708 rad, inside ShaftAngle's accepted range. That range
			' starts just above 44° ≈ 0.7679 rad.
			mShaftAngle = 90.0 / 180.0 * Math.PI
			' One million. The Durability setter accepts any positive value.
			mDurability = 1000000.0#
			' The two corrections start at 0, which lies inside the pinion setter's closed range
			' of -0.5 to 0.5.
			mUnitCorrectionP = 0 '補正係数ピニオン
			mUnitCorrectionG = 0 '補正係数ギヤ
			' 1 is the lowest value the PrecisionSpecification setter accepts.
			mPrecisionSpecification = 1
			mRoughnessFactorI = 1.0
			' Equal counts of 30 and 30 give a tooth ratio of 30/30 = 1, which matches the
			' mDesiredGearRatio default of 1.0 set above.
			mNumberOfTeethP = 30 '歯数ピニオン
			mNumberOfTeethG = 30 '歯数ギヤ
			' Only the pinion width is set here. FaceWidthG stays 0, and because its setter
			' rejects 0, the gear width cannot return to that state once it has been assigned.
			mFaceWidthP = 0.022 '歯幅ピニオン
			mPowerP = 1000.0
			' This must follow the mPowerP line because it copies the value at that moment. Later
			' changes through PowerP do not reach PowerG.
			mPowerG = mPowerP
			' Worked value: 1000 × 2 × π / 60 ≈ 104.72. Both speeds get this same number because
			' both lines use mPowerP.
			mSpeedP = mPowerP * 2.0 * Math.PI / 60.0
			mSpeedG = mPowerP * 2.0 * Math.PI / 60.0
			' Pinion and gear torque get the same default, 9.54, consistent with the equal default
			' speeds and tooth counts.
			mTorqueP = 9.54
			mTorqueG = 9.54
			' 0.92 lies inside the EffeciencyP setter's accepted range of above 0 up to 1.
			mEffeciencyP = 0.92
			mMountingHoleDiameterP = 0.02
			mMountingHoleDiameterG = 0.02
			' These defaults pass the stress setters' test, which requires more than 0 and less
			' than Double.MaxValue.
			mContactStress1 = 1140.0
			mContactStress2 = 1140.0
			mBendingStress1 = 605.0
			mBendingStress2 = 390.0
		End Sub
#End Region

		''' <summary>
		''' The mUOM and mGuide field initializers run before this body. Init then overwrites the
		''' input fields with the default design.
		''' </summary>
		Public Sub New()
			Call Init()
		End Sub

#Region "Property Procedures"

		''' <summary>
		''' Result slot, separate from the FaceWidthP input. It has no check and holds whatever was
		''' last assigned.
		''' </summary>
		Public Property FaceWidthResultP() As Double
			Get
				FaceWidthResultP = mFaceWidthResultP
			End Get
			Set(ByVal value As Double)
				mFaceWidthResultP = value
			End Set
		End Property

		Public Property FaceWidthResultG() As Double
			Get
				FaceWidthResultG = mFaceWidthResultG
			End Get
			Set(ByVal value As Double)
				mFaceWidthResultG = value
			End Set
		End Property

		''' <summary>
		''' The accepted range is 1 to 10000 inclusive. For example, 0.5 or 20000 is ignored and the
		''' previous ratio stays.
		''' </summary>
		Public Property DesiredGearRatio() As Double
			Get
				DesiredGearRatio = mDesiredGearRatio
			End Get
			Set(ByVal Val As Double)
				' VB's And evaluates both comparisons. For Booleans the result equals AndAlso. A
				' NaN value fails both comparisons and is rejected, as in every range-checked
				' setter in this class.
				If Val >= 1.0# And Val <= 10000.0# Then
					mDesiredGearRatio = Val
				End If
			End Set
		End Property

		''' <summary>
		''' The value must be positive. 0 or a negative count is ignored without an error.
		''' </summary>
		Public Property NumberOfTeethP() As Long
			Get
				NumberOfTeethP = mNumberOfTeethP
			End Get
			Set(ByVal Val As Long)
				If Val > 0 Then
					mNumberOfTeethP = Val
				End If
			End Set
		End Property

		Public Property NumberOfTeethG() As Long
			Get
				NumberOfTeethG = mNumberOfTeethG
			End Get
			Set(ByVal Val As Long)
				If Val > 0 Then
					mNumberOfTeethG = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Zero is accepted here (inclusive bound), unlike face width, which needs a value strictly
		''' above zero.
		''' </summary>
		Public Property MountingHoleDiameterP() As Double
			Get
				MountingHoleDiameterP = mMountingHoleDiameterP
			End Get
			Set(ByVal Value As Double)
				Const cMin As Double = 0.0#
				If Value >= cMin Then
					mMountingHoleDiameterP = Value
				End If
			End Set
		End Property

		Public Property MountingHoleDiameterG() As Double
			Get
				MountingHoleDiameterG = mMountingHoleDiameterG
			End Get
			Set(ByVal Value As Double)
				Const cMin As Double = 0.0#
				If Value >= cMin Then
					mMountingHoleDiameterG = Value
				End If
			End Set
		End Property

		''' <summary>
		''' The range is half-open in radians. 10° ≈ 0.1745 rad is accepted, 15° ≈ 0.2618 rad is
		''' accepted, and a value equal to cMax is rejected.
		''' </summary>
		Public Property PressureAngle() As Double
			Get
				PressureAngle = mPressureAngle
			End Get
			Set(ByVal Val As Double)
				Const cMin As Double = 10 / 180 * Math.PI
				Const cMax As Double = 0.523598950131224
				If Val >= cMin And Val < cMax Then
					mPressureAngle = Val
				End If
			End Set
		End Property
		''' <summary>
		''' Half-open range in radians. 0 is accepted, so a straight-tooth value of zero can be
		''' restored. A value equal to cMax is rejected.
		''' </summary>
		Public Property SpiralAngle() As Double
			Get
				SpiralAngle = mSpiralAngle
			End Get
			Set(ByVal Val As Double)
				Const cMin As Double = 0 / 180 * Math.PI
				Const cMax As Double = 0.6108654127309405
				If Val >= cMin And Val < cMax Then
					mSpiralAngle = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Only a lower bound is applied, and it is inclusive: 0.001 is accepted and 0.0009 is
		''' ignored. There is no upper limit.
		''' </summary>
		Public Property Module_Renamed() As Double
			Get
				Module_Renamed = mModule
			End Get
			Set(ByVal Val As Double)
				Const cMin As Double = 0.001
				If Val >= cMin Then
					mModule = Val
				End If
			End Set
		End Property

		''' <summary>
		''' No check is made. Any value of the enum type is stored, including an integer explicitly
		''' cast outside 0 and 1.
		''' </summary>
		Public Property Direction() As SEERBevelGear.gearDirection
			Get
				Direction = mDirection
			End Get
			Set(ByVal Val As SEERBevelGear.gearDirection)
				mDirection = Val
			End Set
		End Property

		''' <summary>
		''' Negative values are rejected and 0 is accepted. Init leaves this at 0.
		''' </summary>
		Public Property ToothThicknessModificationCoefficient() As Double
			Get
				ToothThicknessModificationCoefficient = mToothThicknessModificationCoefficient
			End Get
			Set(ByVal Val As Double)
				Const cMin As Double = 0.0#
				If Val >= cMin Then
					mToothThicknessModificationCoefficient = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Closed range of -0.5 to 0.5. For example, 0.6 is ignored and -0.5 is stored.
		''' </summary>
		Public Property UnitCorrectionP() As Double
			Get
				UnitCorrectionP = mUnitCorrectionP
			End Get
			Set(ByVal Value As Double)
				Const cMin As Double = -0.5
				Const cMax As Double = 0.5
				If Value >= cMin And Value <= cMax Then
					mUnitCorrectionP = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike the pinion setter, this stores any value, including values outside -0.5 to 0.5.
		''' </summary>
		Public Property UnitCorrectionG() As Double
			Get
				UnitCorrectionG = mUnitCorrectionG
			End Get
			Set(ByVal Value As Double)
				mUnitCorrectionG = Value
			End Set
		End Property

		''' <summary>
		''' Stored as given. Nothing in this class ties it to the sum of UnitCorrectionP and
		''' UnitCorrectionG.
		''' </summary>
		Public Property TotalUnitCorrection() As Double
			Get
				TotalUnitCorrection = mTotalUnitCorrection
			End Get
			Set(ByVal Value As Double)
				mTotalUnitCorrection = Value
			End Set
		End Property

		''' <summary>
		''' The value must be above zero. Setting PowerP does not update PowerG, the speeds or the
		''' torques, so keeping them consistent is the caller's job.
		''' </summary>
		Public Property PowerP() As Double
			Get
				PowerP = mPowerP
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# Then
					mPowerP = Val
				End If
			End Set
		End Property

		''' <summary>
		''' PowerG is checked the same way as PowerP but stored separately. Its initial value is a
		''' copy taken in Init.
		''' </summary>
		Public Property PowerG() As Double
			Get
				PowerG = mPowerG
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# Then
					mPowerG = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Accepted range is above 0 up to 1. 1.0 is stored and 0 is ignored.
		''' </summary>
		Public Property EffeciencyP() As Double
			Get
				EffeciencyP = mEffeciencyP
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# And Val <= 1.0# Then
					mEffeciencyP = Val
				End If
			End Set
		End Property

		''' <summary>
		''' The value must be positive. The speeds are independent of each other and of the power
		''' inputs.
		''' </summary>
		Public Property SpeedP() As Double
			Get
				SpeedP = mSpeedP
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# Then
					mSpeedP = Val
				End If
			End Set
		End Property

		Public Property SpeedG() As Double
			Get
				SpeedG = mSpeedG
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# Then
					mSpeedG = Val
				End If
			End Set
		End Property

		''' <summary>
		''' The value must be positive. Torque is stored as given and is not recomputed from power
		''' and speed.
		''' </summary>
		Public Property TorqueP() As Double
			Get
				TorqueP = mTorqueP
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# Then
					mTorqueP = Val
				End If
			End Set
		End Property

		Public Property TorqueG() As Double
			Get
				TorqueG = mTorqueG
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# Then
					mTorqueG = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Accepted range is 1 to 12 inclusive. For example, 0 or 13 is ignored.
		''' </summary>
		Public Property PrecisionSpecification() As Short
			Get
				PrecisionSpecification = mPrecisionSpecification
			End Get
			Set(ByVal Val As Short)
				If Val > 0 And Val <= 12 Then
					mPrecisionSpecification = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Any positive value is accepted, with no upper bound. Init uses 1.2.
		''' </summary>
		Public Property ApplicationFactor() As Double
			Get
				ApplicationFactor = mApplicationFactor
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# Then
					mApplicationFactor = Val
				End If
			End Set
		End Property

		''' <summary>
		''' The value must be positive. There is no lower limit beyond zero, so a very small cycle
		''' count is accepted.
		''' </summary>
		Public Property Durability() As Double
			Get
				Durability = mDurability
			End Get
			Set(ByVal Val As Double)
				If Val > 0 Then
					mDurability = Val
				End If
			End Set
		End Property

		''' <summary>
		''' From here on, most properties are result slots. Each unchecked setter stores any value,
		''' and reading one back returns the last write, or 0.
		''' </summary>
		Public Property NormalPressureAngle() As Double
			Get
				NormalPressureAngle = mNormalPressureAngle
			End Get
			Set(ByVal Value As Double)
				mNormalPressureAngle = Value
			End Set
		End Property

		Public Property TanOperatingPressureAngleP() As Double
			Get
				TanOperatingPressureAngleP = mTanOperatingPressureAngleP
			End Get
			Set(ByVal Value As Double)
				mTanOperatingPressureAngleP = Value
			End Set
		End Property

		Public Property BaseSpiralAngleP() As Double
			Get
				BaseSpiralAngleP = mBaseSpiralAngleP
			End Get
			Set(ByVal Value As Double)
				mBaseSpiralAngleP = Value
			End Set
		End Property

		Public Property TanModuleP() As Double
			Get
				TanModuleP = mTanModuleP
			End Get
			Set(ByVal Value As Double)
				mTanModuleP = Value
			End Set
		End Property

		Public Property CircularPitchP() As Double
			Get
				CircularPitchP = mCircularPitchP
			End Get
			Set(ByVal Value As Double)
				mCircularPitchP = Value
			End Set
		End Property

		Public Property TanCircularPitchP() As Double
			Get
				TanCircularPitchP = mTanCircularPitchP
			End Get
			Set(ByVal Value As Double)
				mTanCircularPitchP = Value
			End Set
		End Property

		Public Property BaseCircularPitchP() As Double
			Get
				BaseCircularPitchP = mBaseCircularPitchP
			End Get
			Set(ByVal Value As Double)
				mBaseCircularPitchP = Value
			End Set
		End Property

		''' <summary>
		''' Transverse contact ratio result. It is stored without a check and is unrelated to the
		''' input setters.
		''' </summary>
		Public Property TransverseContactRatioP() As Double
			Get
				TransverseContactRatioP = mTransverseContactRatioP
			End Get
			Set(ByVal Value As Double)
				mTransverseContactRatioP = Value
			End Set
		End Property

		''' <summary>
		''' Result slot. It is not linked to DesiredGearRatio or to the tooth counts.
		''' </summary>
		Public Property VirtualGearRatio() As Double
			Get
				VirtualGearRatio = mVirtualGearRatio
			End Get
			Set(ByVal Value As Double)
				mVirtualGearRatio = Value
			End Set
		End Property

		''' <summary>
		''' Display copies of power, speed and torque. Writing them does not touch PowerP, SpeedP or
		''' TorqueP.
		''' </summary>
		Public Property PowerResultP() As Double
			Get
				PowerResultP = mPowerResultP
			End Get
			Set(ByVal Value As Double)
				mPowerResultP = Value
			End Set
		End Property

		Public Property PowerResultG() As Double
			Get
				PowerResultG = mPowerResultG
			End Get
			Set(ByVal Value As Double)
				mPowerResultG = Value
			End Set
		End Property

		Public Property SpeedResultP() As Double
			Get
				SpeedResultP = mSpeedResultP
			End Get
			Set(ByVal Value As Double)
				mSpeedResultP = Value
			End Set
		End Property

		Public Property SpeedResultG() As Double
			Get
				SpeedResultG = mSpeedResultG
			End Get
			Set(ByVal Value As Double)
				mSpeedResultG = Value
			End Set
		End Property

		Public Property TorqueResultP() As Double
			Get
				TorqueResultP = mTorqueResultP
			End Get
			Set(ByVal Value As Double)
				mTorqueResultP = Value
			End Set
		End Property

		Public Property TorqueResultG() As Double
			Get
				TorqueResultG = mTorqueResultG
			End Get
			Set(ByVal Value As Double)
				mTorqueResultG = Value
			End Set
		End Property

		''' <summary>
		''' Uses Return instead of assigning to the property name. Both forms give the same result
		''' in VB.
		''' </summary>
		Public Property UnitCorrectionResultP() As Double
			Get
				Return mUnitCorrectionResultP
			End Get
			Set(ByVal value As Double)
				mUnitCorrectionResultP = value
			End Set
		End Property

		Public Property UnitCorrectionResultG() As Double
			Get
				Return mUnitCorrectionResultG
			End Get
			Set(ByVal value As Double)
				mUnitCorrectionResultG = value
			End Set
		End Property

		Public Property FaceWidthRatioResultP() As Double
			Get
				FaceWidthRatioResultP = mFaceWidthRatioResultP
			End Get
			Set(ByVal Value As Double)
				mFaceWidthRatioResultP = Value
			End Set
		End Property

		Public Property FaceWidthRatioResultG() As Double
			Get
				FaceWidthRatioResultG = mFaceWidthRatioResultG
			End Get
			Set(ByVal Value As Double)
				mFaceWidthRatioResultG = Value
			End Set
		End Property

		''' <summary>
		''' Allowable loads and safety factors are stored per member. Nothing here compares them
		''' with the allowable stress inputs.
		''' </summary>
		Public Property AllowableBendingLoadP() As Double
			Get
				AllowableBendingLoadP = mAllowableBendingLoadP
			End Get
			Set(ByVal Value As Double)
				mAllowableBendingLoadP = Value
			End Set
		End Property

		Public Property AllowableBendingLoadG() As Double
			Get
				AllowableBendingLoadG = mAllowableBendingLoadG
			End Get
			Set(ByVal Value As Double)
				mAllowableBendingLoadG = Value
			End Set
		End Property

		Public Property SafetyFactorBendingP() As Double
			Get
				SafetyFactorBendingP = mSafetyFactorBendingP
			End Get
			Set(ByVal Value As Double)
				mSafetyFactorBendingP = Value
			End Set
		End Property

		Public Property SafetyFactorBendingG() As Double
			Get
				SafetyFactorBendingG = mSafetyFactorBendingG
			End Get
			Set(ByVal Value As Double)
				mSafetyFactorBendingG = Value
			End Set
		End Property

		Public Property AllowablePittingLoadP() As Double
			Get
				AllowablePittingLoadP = mAllowablePittingLoadP
			End Get
			Set(ByVal Value As Double)
				mAllowablePittingLoadP = Value
			End Set
		End Property

		Public Property AllowablePittingLoadG() As Double
			Get
				AllowablePittingLoadG = mAllowablePittingLoadG
			End Get
			Set(ByVal Value As Double)
				mAllowablePittingLoadG = Value
			End Set
		End Property

		Public Property SafetyFactorPittingP() As Double
			Get
				SafetyFactorPittingP = mSafetyFactorPittingP
			End Get
			Set(ByVal Value As Double)
				mSafetyFactorPittingP = Value
			End Set
		End Property

		Public Property SafetyFactorPittingG() As Double
			Get
				SafetyFactorPittingG = mSafetyFactorPittingG
			End Get
			Set(ByVal Value As Double)
				mSafetyFactorPittingG = Value
			End Set
		End Property

		''' <summary>
		''' The stress results pair up by index with the ContactStress1/2 and BendingStress1/2
		''' inputs, but the class never compares them.
		''' </summary>
		Public Property ContactStress1Result() As Double
			Get
				ContactStress1Result = mContactStress1Result
			End Get
			Set(ByVal Value As Double)
				mContactStress1Result = Value
			End Set
		End Property

		Public Property ContactStress2Result() As Double
			Get
				ContactStress2Result = mContactStress2Result
			End Get
			Set(ByVal Value As Double)
				mContactStress2Result = Value
			End Set
		End Property

		Public Property BendingStress1Result() As Double
			Get
				BendingStress1Result = mBendingStress1Result
			End Get
			Set(ByVal Value As Double)
				mBendingStress1Result = Value
			End Set
		End Property

		Public Property BendingStress2Result() As Double
			Get
				BendingStress2Result = mBendingStress2Result
			End Get
			Set(ByVal Value As Double)
				mBendingStress2Result = Value
			End Set
		End Property

		''' <summary>
		''' Reads False on an instance whose result has never been assigned.
		''' </summary>
		Public Property StrengthCheck() As Boolean
			Get
				StrengthCheck = mStrengthCheck
			End Get
			Set(ByVal Value As Boolean)
				mStrengthCheck = Value
			End Set
		End Property

		''' <summary>
		''' The diameter results are stored per member without any relation checks, for example
		''' between outside and root diameter.
		''' </summary>
		Public Property OutsideDiameterP() As Double
			Get
				OutsideDiameterP = mOutsideDiameterP
			End Get
			Set(ByVal Value As Double)
				mOutsideDiameterP = Value
			End Set
		End Property

		Public Property OutsideDiameterG() As Double
			Get
				OutsideDiameterG = mOutsideDiameterG
			End Get
			Set(ByVal Value As Double)
				mOutsideDiameterG = Value
			End Set
		End Property

		Public Property PitchDiameterP() As Double
			Get
				PitchDiameterP = mPitchDiameterP
			End Get
			Set(ByVal Value As Double)
				mPitchDiameterP = Value
			End Set
		End Property

		Public Property PitchDiameterG() As Double
			Get
				PitchDiameterG = mPitchDiameterG
			End Get
			Set(ByVal Value As Double)
				mPitchDiameterG = Value
			End Set
		End Property

		Public Property RootDiameterP() As Double
			Get
				RootDiameterP = mRootDiameterP
			End Get
			Set(ByVal Value As Double)
				mRootDiameterP = Value
			End Set
		End Property

		Public Property RootDiameterG() As Double
			Get
				RootDiameterG = mRootDiameterG
			End Get
			Set(ByVal Value As Double)
				mRootDiameterG = Value
			End Set
		End Property

		Public Property WorkPitchDiameterP() As Double
			Get
				WorkPitchDiameterP = mWorkPitchDiameterP
			End Get
			Set(ByVal Value As Double)
				mWorkPitchDiameterP = Value
			End Set
		End Property

		Public Property WorkPitchDiameterG() As Double
			Get
				WorkPitchDiameterG = mWorkPitchDiameterG
			End Get
			Set(ByVal Value As Double)
				mWorkPitchDiameterG = Value
			End Set
		End Property

		Public Property ChordalThicknessP() As Double
			Get
				ChordalThicknessP = mChordalThicknessP
			End Get
			Set(ByVal Value As Double)
				mChordalThicknessP = Value
			End Set
		End Property

		Public Property ChordalThicknessG() As Double
			Get
				ChordalThicknessG = mChordalThicknessG
			End Get
			Set(ByVal Value As Double)
				mChordalThicknessG = Value
			End Set
		End Property

		Public Property ChordLengthP() As Double
			Get
				ChordLengthP = mChordLengthP
			End Get
			Set(ByVal Value As Double)
				mChordLengthP = Value
			End Set
		End Property

		Public Property ChordLengthG() As Double
			Get
				ChordLengthG = mChordLengthG
			End Get
			Set(ByVal Value As Double)
				mChordLengthG = Value
			End Set
		End Property

		Public Property ToothThicknessP() As Double
			Get
				ToothThicknessP = mToothThicknessP
			End Get
			Set(ByVal Value As Double)
				mToothThicknessP = Value
			End Set
		End Property

		Public Property ToothThicknessG() As Double
			Get
				ToothThicknessG = mToothThicknessG
			End Get
			Set(ByVal Value As Double)
				mToothThicknessG = Value
			End Set
		End Property

		''' <summary>
		''' Force results are not derived from TorqueP or the diameters inside this class.
		''' </summary>
		Public Property TangentialForce() As Double
			Get
				TangentialForce = mTangentialForce
			End Get
			Set(ByVal Value As Double)
				mTangentialForce = Value
			End Set
		End Property

		Public Property RadialForce() As Double
			Get
				RadialForce = mRadialForce
			End Get
			Set(ByVal Value As Double)
				mRadialForce = Value
			End Set
		End Property

		Public Property AxialForce() As Double
			Get
				AxialForce = mAxialForce
			End Get
			Set(ByVal Value As Double)
				mAxialForce = Value
			End Set
		End Property

		Public Property NormalForce() As Double
			Get
				NormalForce = mNormalForce
			End Get
			Set(ByVal Value As Double)
				mNormalForce = Value
			End Set
		End Property

		''' <summary>
		''' The velocity results are stored as given.
		''' </summary>
		Public Property CircumferentialVelocity() As Double
			Get
				CircumferentialVelocity = mCircumferentialVelocity
			End Get
			Set(ByVal Value As Double)
				mCircumferentialVelocity = Value
			End Set
		End Property

		Public Property ResonanceSpeed() As Double
			Get
				ResonanceSpeed = mResonanceSpeed
			End Get
			Set(ByVal Value As Double)
				mResonanceSpeed = Value
			End Set
		End Property

		''' <summary>
		''' Load and rating factor results. Each one is a plain stored number.
		''' </summary>
		Public Property DynaFactorP() As Double
			Get
				DynaFactorP = mDynaFactorP
			End Get
			Set(ByVal Value As Double)
				mDynaFactorP = Value
			End Set
		End Property

		Public Property DynaFactorG() As Double
			Get
				DynaFactorG = mDynaFactorG
			End Get
			Set(ByVal Value As Double)
				mDynaFactorG = Value
			End Set
		End Property

		Public Property FaceLoadFactorP() As Double
			Get
				FaceLoadFactorP = mFaceLoadFactorP
			End Get
			Set(ByVal Value As Double)
				mFaceLoadFactorP = Value
			End Set
		End Property

		Public Property FaceLoadFactorG() As Double
			Get
				FaceLoadFactorG = mFaceLoadFactorG
			End Get
			Set(ByVal Value As Double)
				mFaceLoadFactorG = Value
			End Set
		End Property

		Public Property TransverseLoadFactorP() As Double
			Get
				TransverseLoadFactorP = mTransverseLoadFactorP
			End Get
			Set(ByVal Value As Double)
				mTransverseLoadFactorP = Value
			End Set
		End Property

		Public Property TransverseLoadFactorG() As Double
			Get
				TransverseLoadFactorG = mTransverseLoadFactorG
			End Get
			Set(ByVal Value As Double)
				mTransverseLoadFactorG = Value
			End Set
		End Property

		''' <summary>
		''' Single factors shared by the pair. One value covers both members.
		''' </summary>
		Public Property ElasticityFactor() As Double
			Get
				ElasticityFactor = mElasticityFactor
			End Get
			Set(ByVal Value As Double)
				mElasticityFactor = Value
			End Set
		End Property

		Public Property ZoneFactor() As Double
			Get
				ZoneFactor = mZoneFactor
			End Get
			Set(ByVal Value As Double)
				mZoneFactor = Value
			End Set
		End Property

		Public Property LubricantFactor() As Double
			Get
				LubricantFactor = mLubricantFactor
			End Get
			Set(ByVal Value As Double)
				mLubricantFactor = Value
			End Set
		End Property

		Public Property VelocityFactor() As Double
			Get
				VelocityFactor = mVelocityFactor
			End Get
			Set(ByVal Value As Double)
				mVelocityFactor = Value
			End Set
		End Property

		Public Property SpiralAngleFactorContact() As Double
			Get
				SpiralAngleFactorContact = mSpiralAngleFactorContact
			End Get
			Set(ByVal Value As Double)
				mSpiralAngleFactorContact = Value
			End Set
		End Property

		Public Property WorkHardenFactor() As Double
			Get
				WorkHardenFactor = mWorkHardenFactor
			End Get
			Set(ByVal Value As Double)
				mWorkHardenFactor = Value
			End Set
		End Property

		''' <summary>
		''' Life factors are kept separately for contact and for bending, and per member.
		''' </summary>
		Public Property LifeFactorContactP() As Double
			Get
				LifeFactorContactP = mLifeFactorContactP
			End Get
			Set(ByVal Value As Double)
				mLifeFactorContactP = Value
			End Set
		End Property

		Public Property LifeFactorContactG() As Double
			Get
				LifeFactorContactG = mLifeFactorContactG
			End Get
			Set(ByVal Value As Double)
				mLifeFactorContactG = Value
			End Set
		End Property

		''' <summary>
		''' Form and stress-correction factors come as pinion/gear pairs.
		''' </summary>
		Public Property FormFactorP() As Double
			Get
				FormFactorP = mFormFactorP
			End Get
			Set(ByVal Value As Double)
				mFormFactorP = Value
			End Set
		End Property

		Public Property FormFactorG() As Double
			Get
				FormFactorG = mFormFactorG
			End Get
			Set(ByVal Value As Double)
				mFormFactorG = Value
			End Set
		End Property

		Public Property StressCorrectFactorP() As Double
			Get
				StressCorrectFactorP = mStressCorrectFactorP
			End Get
			Set(ByVal Value As Double)
				mStressCorrectFactorP = Value
			End Set
		End Property

		Public Property StressCorrectFactorG() As Double
			Get
				StressCorrectFactorG = mStressCorrectFactorG
			End Get
			Set(ByVal Value As Double)
				mStressCorrectFactorG = Value
			End Set
		End Property

		Public Property SpiralAngleFactorBending() As Double
			Get
				SpiralAngleFactorBending = mSpiralAngleFactorBending
			End Get
			Set(ByVal Value As Double)
				mSpiralAngleFactorBending = Value
			End Set
		End Property

		Public Property ContactRatioFactorBending() As Double
			Get
				ContactRatioFactorBending = mContactRatioFactorBending
			End Get
			Set(ByVal Value As Double)
				mContactRatioFactorBending = Value
			End Set
		End Property

		Public Property LifeFactorBendingP() As Double
			Get
				LifeFactorBendingP = mLifeFactorBendingP
			End Get
			Set(ByVal Value As Double)
				mLifeFactorBendingP = Value
			End Set
		End Property

		Public Property LifeFactorBendingG() As Double
			Get
				LifeFactorBendingG = mLifeFactorBendingG
			End Get
			Set(ByVal Value As Double)
				mLifeFactorBendingG = Value
			End Set
		End Property

		Public Property NotchFactorP() As Double
			Get
				NotchFactorP = mNotchFactorP
			End Get
			Set(ByVal Value As Double)
				mNotchFactorP = Value
			End Set
		End Property

		Public Property NotchFactorG() As Double
			Get
				NotchFactorG = mNotchFactorG
			End Get
			Set(ByVal Value As Double)
				mNotchFactorG = Value
			End Set
		End Property

		''' <summary>
		''' Tolerance limits are stored as given. Their units and meaning are not checked here.
		''' </summary>
		Public Property LmtDeviationSpiralAngle() As Double
			Get
				LmtDeviationSpiralAngle = mLmtDeviationSpiralAngle
			End Get
			Set(ByVal Value As Double)
				mLmtDeviationSpiralAngle = Value
			End Set
		End Property

		Public Property LmtDeviationSpiralAngleFx() As Double
			Get
				LmtDeviationSpiralAngleFx = mLmtDeviationSpiralAngleFx
			End Get
			Set(ByVal Value As Double)
				mLmtDeviationSpiralAngleFx = Value
			End Set
		End Property

		Public Property LmtDeviationSpiralAngleFy() As Double
			Get
				LmtDeviationSpiralAngleFy = mLmtDeviationSpiralAngleFy
			End Get
			Set(ByVal Value As Double)
				mLmtDeviationSpiralAngleFy = Value
			End Set
		End Property

		Public Property CircumRunOutP() As Double
			Get
				CircumRunOutP = mCircumRunOutP
			End Get
			Set(ByVal Value As Double)
				mCircumRunOutP = Value
			End Set
		End Property

		Public Property CircumRunOutG() As Double
			Get
				CircumRunOutG = mCircumRunOutG
			End Get
			Set(ByVal Value As Double)
				mCircumRunOutG = Value
			End Set
		End Property

		Public Property LmtDeviationAxialPitchP() As Double
			Get
				LmtDeviationAxialPitchP = mLmtDeviationAxialPitchP
			End Get
			Set(ByVal Value As Double)
				mLmtDeviationAxialPitchP = Value
			End Set
		End Property

		Public Property LmtDeviationAxialPitchG() As Double
			Get
				LmtDeviationAxialPitchG = mLmtDeviationAxialPitchG
			End Get
			Set(ByVal Value As Double)
				mLmtDeviationAxialPitchG = Value
			End Set
		End Property

		Public Property LmtDeviationBasicPitchP() As Double
			Get
				LmtDeviationBasicPitchP = mLmtDeviationBasicPitchP
			End Get
			Set(ByVal Value As Double)
				mLmtDeviationBasicPitchP = Value
			End Set
		End Property

		Public Property LmtDeviationBasicPitchG() As Double
			Get
				LmtDeviationBasicPitchG = mLmtDeviationBasicPitchG
			End Get
			Set(ByVal Value As Double)
				mLmtDeviationBasicPitchG = Value
			End Set
		End Property

		''' <summary>
		''' Rejects zero, negatives, Double.MaxValue itself and positive infinity. For example, 1140
		''' is accepted.
		''' </summary>
		Public Property ContactStress1() As Double
			Get
				ContactStress1 = mContactStress1
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# And Val < Double.MaxValue Then
					mContactStress1 = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Same acceptance test as ContactStress1, on its own field.
		''' </summary>
		Public Property ContactStress2() As Double
			Get
				ContactStress2 = mContactStress2
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# And Val < Double.MaxValue Then
					mContactStress2 = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Same acceptance test as the contact stress setters. The Init default is 605.
		''' </summary>
		Public Property BendingStress1() As Double
			Get
				BendingStress1 = mBendingStress1
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# And Val < Double.MaxValue Then
					mBendingStress1 = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Same acceptance test. The Init default of 390 differs from BendingStress1.
		''' </summary>
		Public Property BendingStress2() As Double
			Get
				BendingStress2 = mBendingStress2
			End Get
			Set(ByVal Val As Double)
				If Val > 0.0# And Val < Double.MaxValue Then
					mBendingStress2 = Val
				End If
			End Set
		End Property

		''' <summary>
		''' The bounds run the opposite way to PressureAngle: the lower bound is exclusive and the
		''' upper is inclusive. Exactly 44° ≈ 0.7679 rad is rejected, and π/2 is accepted.
		''' </summary>
		Public Property ShaftAngle() As Double
			Get
				ShaftAngle = mShaftAngle
			End Get
			Set(ByVal Val As Double)
				Const cMin As Double = 44 / 180 * Math.PI
				Const cMax As Double = 2.0943952769261207
				If Val > cMin And Val <= cMax Then
					mShaftAngle = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Base diameter results for both members follow. Each is unchecked.
		''' </summary>
		Public Property BaseDiameterP() As Double
			Get
				BaseDiameterP = mBaseDiameterP
			End Get
			Set(ByVal value As Double)
				mBaseDiameterP = value
			End Set
		End Property
		Public Property BaseDiameterG() As Double
			Get
				BaseDiameterG = mBaseDiameterG
			End Get
			Set(ByVal value As Double)
				mBaseDiameterG = value
			End Set
		End Property
		''' <summary>
		''' Comparative and equivalent tooth counts are Double results, not Long like the tooth
		''' count inputs.
		''' </summary>
		Public Property ComparativeNumOfTeethP() As Double
			Get
				ComparativeNumOfTeethP = mComparativeNumOfTeethP
			End Get
			Set(ByVal value As Double)
				mComparativeNumOfTeethP = value
			End Set
		End Property
		Public Property ComparativeNumOfTeethG() As Double
			Get
				ComparativeNumOfTeethG = mComparativeNumOfTeethG
			End Get
			Set(ByVal value As Double)
				mComparativeNumOfTeethG = value
			End Set
		End Property
		Public Property EquivalentNumOfTeethP() As Double
			Get
				EquivalentNumOfTeethP = mEquivalentNumOfTeethP
			End Get
			Set(ByVal value As Double)
				mEquivalentNumOfTeethP = value
			End Set
		End Property
		Public Property EquivalentNumOfTeethG() As Double
			Get
				EquivalentNumOfTeethG = mEquivalentNumOfTeethG
			End Get
			Set(ByVal value As Double)
				mEquivalentNumOfTeethG = value
			End Set
		End Property
		''' <summary>
		''' Result slot written and read as given.
		''' </summary>
		Public Property NormalModuleMiddlePlane() As Double
			Get
				NormalModuleMiddlePlane = mNormalModuleMiddlePlane
			End Get
			Set(ByVal value As Double)
				mNormalModuleMiddlePlane = value
			End Set
		End Property
		''' <summary>
		''' Result slot. It is not derived from the module or the tooth counts within this class.
		''' </summary>
		Public Property VirtualCenterDistance() As Double
			Get
				VirtualCenterDistance = mVirtualCenterDistance
			End Get
			Set(ByVal value As Double)
				mVirtualCenterDistance = value
			End Set
		End Property
		''' <summary>
		''' The overlap and modified contact ratio results are stored separately from
		''' TransverseContactRatioP.
		''' </summary>
		Public Property OverlapRatio() As Double
			Get
				OverlapRatio = mOverlapRatio
			End Get
			Set(ByVal value As Double)
				mOverlapRatio = value
			End Set
		End Property
		Public Property ModifiedContactRatio() As Double
			Get
				ModifiedContactRatio = mModifiedContactRatio
			End Get
			Set(ByVal value As Double)
				mModifiedContactRatio = value
			End Set
		End Property
		Public Property MidZoneFactorP() As Double
			Get
				MidZoneFactorP = mMidZoneFactorP
			End Get
			Set(ByVal value As Double)
				mMidZoneFactorP = value
			End Set
		End Property
		Public Property MidZoneFactorG() As Double
			Get
				MidZoneFactorG = mMidZoneFactorG
			End Get
			Set(ByVal value As Double)
				mMidZoneFactorG = value
			End Set
		End Property
		''' <summary>
		''' A single load sharing factor is stored for the pair.
		''' </summary>
		Public Property LoadSharingFactor() As Double
			Get
				LoadSharingFactor = mLoadSharingFactor
			End Get
			Set(ByVal value As Double)
				mLoadSharingFactor = value
			End Set
		End Property
		Public Property BevelGearFactor() As Double
			Get
				BevelGearFactor = mBevelGearFactor
			End Get
			Set(ByVal value As Double)
				mBevelGearFactor = value
			End Set
		End Property
		''' <summary>
		''' Computed result slot, distinct from the RoughnessFactorI input and the unused
		''' mAdvancedRoughnessFactor field.
		''' </summary>
		Public Property RoughnessFactor() As Double
			Get
				RoughnessFactor = mRoughnessFactor
			End Get
			Set(ByVal value As Double)
				mRoughnessFactor = value
			End Set
		End Property
		''' <summary>
		''' Size factor results per member, separate from the Advanced size factor inputs.
		''' </summary>
		Public Property SizeFactorP() As Double
			Get
				SizeFactorP = mSizeFactorP
			End Get
			Set(ByVal value As Double)
				mSizeFactorP = value
			End Set
		End Property
		Public Property SizeFactorG() As Double
			Get
				SizeFactorG = mSizeFactorG
			End Get
			Set(ByVal value As Double)
				mSizeFactorG = value
			End Set
		End Property

		''' <summary>
		''' Strictly positive. 0 is ignored, and Init's default is 0.022.
		''' </summary>
		Public Property FaceWidthP() As Double
			Get
				FaceWidthP = mFaceWidthP
			End Get
			Set(ByVal Value As Double)
				Const cMin As Double = 0.0#
				If Value > cMin Then
					mFaceWidthP = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Same strict check as FaceWidthP. Init does not set it, so it reads 0 until the first
		''' assignment above zero.
		''' </summary>
		Public Property FaceWidthG() As Double
			Get
				FaceWidthG = mFaceWidthG
			End Get
			Set(ByVal Value As Double)
				Const cMin As Double = 0.0#
				If Value > cMin Then
					mFaceWidthG = Value
				End If
			End Set
		End Property

		''' <summary>
		''' The lower bound of 0.8 is inclusive and there is no upper limit. Init uses 1.0.
		''' </summary>
		Public Property RoughnessFactorI() As Double
			Get
				RoughnessFactorI = mRoughnessFactorI
			End Get
			Set(ByVal Val As Double)
				Const cMin As Double = 0.8
				If Val >= cMin Then
					mRoughnessFactorI = Val
				End If
			End Set
		End Property

		''' <summary>
		''' Unchecked input, 0 until assigned.
		''' </summary>
		Public Property AdvancedSizeFactorContactP() As Double
			Get
				AdvancedSizeFactorContactP = mAdvancedSizeFactorContactP
			End Get
			Set(ByVal Value As Double)
				mAdvancedSizeFactorContactP = Value
			End Set
		End Property

		Public Property AdvancedSizeFactorContactG() As Double
			Get
				AdvancedSizeFactorContactG = mAdvancedSizeFactorContactG
			End Get
			Set(ByVal Value As Double)
				mAdvancedSizeFactorContactG = Value
			End Set
		End Property

		Public Property AdvancedSizeFactorBendingP() As Double
			Get
				AdvancedSizeFactorBendingP = mAdvancedSizeFactorBendingP
			End Get
			Set(ByVal Value As Double)
				mAdvancedSizeFactorBendingP = Value
			End Set
		End Property

		Public Property AdvancedSizeFactorBendingG() As Double
			Get
				AdvancedSizeFactorBendingG = mAdvancedSizeFactorBendingG
			End Get
			Set(ByVal Value As Double)
				mAdvancedSizeFactorBendingG = Value
			End Set
		End Property

		''' <summary>
		''' The setter swaps in a new object. Init's DistributionCorrection choice applies only to
		''' the Guide created with the field.
		''' </summary>
		Public Property Guide() As SEERBevelGuide
			Get
				Guide = mGuide
			End Get
			Set(ByVal Val As SEERBevelGuide)
				mGuide = Val
			End Set
		End Property

        ''' <summary>
        ''' Read-only. It returns the instance created by the field initializer, which stays the
        ''' same for this object's lifetime.
        ''' </summary>
        Public ReadOnly Property UOM() As SEERUnitOfMeasureClass
            Get
                UOM = mUOM
            End Get
        End Property
#End Region
	End Class
End Namespace
