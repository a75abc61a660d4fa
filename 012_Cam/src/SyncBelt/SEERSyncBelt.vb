' Gathers every input and computed output of a synchronous belt drive design in one object:
' unit-of-measure settings, the solve-guide choices, three pulleys, drive parameters such as
' power, speed and center distances, and a long list of result values. The constructor creates the
' owned objects, fills the pulley array and writes defaults straight into the backing fields.
' Input setters keep only values inside their allowed range and silently drop the rest, while
' result setters store whatever they receive. Pulleys are read and replaced through the Pulley
' default property or its Item alias, both indexed 0 to 2.
Namespace SyncBelt
Friend Class SEERSyncBelt
    'This is for unit of measure variables 
    Private mUOM As SEERCommon.SEERUnitOfMeasureClass
    ''' <summary>
    ''' Read-only: the unit-of-measure object is created once in the constructor, and the same
    ''' instance is returned for the object's whole life.
    ''' </summary>
    ReadOnly Property UOM() As SEERCommon.SEERUnitOfMeasureClass
        Get
            UOM = mUOM
        End Get
    End Property

    ''' <summary>
    ''' The constructor creates this with default design criteria, load calculation, design method
    ''' and assembly relation. Assigning a new guide through the setter replaces the object holding
    ''' those defaults.
    ''' </summary>
    Private mGuide As SEERSyncBeltGuide
    Property Guide() As SEERSyncBeltGuide
        Get
            Guide = mGuide
        End Get
        Set(ByVal Value As SEERSyncBeltGuide)
            mGuide = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor gives this array three slots (indices 0, 1, 2) whatever NumberOfPullys
    ''' holds.
    ''' </summary>
    Private mPulley() As SEERPulley
    ''' <summary>
    ''' As the default property, belt(1) on a SEERSyncBelt reaches the second pulley. An index
    ''' outside 0 to 2 raises IndexOutOfRangeException. Setting replaces the whole pulley object in
    ''' that slot.
    ''' </summary>
    Default Property Pulley(ByVal cindex As Short) As SEERPulley
        Get
            Pulley = mPulley(cindex)
        End Get
        Set(ByVal Value As SEERPulley)
            mPulley(cindex) = Value
        End Set
    End Property
    ''' <summary>The callers' name of the default property Pulley.</summary>
    Public Property Item(ByVal cindex As Short) As SEERPulley
        Get
            ' Forwards to the default property, so both names read and write the same array slot.
            Return Pulley(cindex)
        End Get
        Set(ByVal Value As SEERPulley)
            Pulley(cindex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Section number with no range check. The fill routines in modFillArrays group 0 to 23 into
    ''' belt families, for example 9 to 11 into the L columns, which is where the constructor's
    ''' default of 11 falls.
    ''' </summary>
    Private mSection As Short
    Property Section() As Short
        Get
            Section = mSection
        End Get
        Set(ByVal Value As Short)
            mSection = Value
        End Set
    End Property

    Private mNumberOfPullys As Short
    Property NumberOfPullys() As Short
        Get
            NumberOfPullys = mNumberOfPullys
        End Get
        Set(ByVal Value As Short)
            ' Only positive counts are stored; 0 or a negative number leaves the current value,
            ' which is 2 after construction. Counts above 3 also pass this check, while the pulley
            ' array keeps its three slots.
            If Value > 0 Then
                mNumberOfPullys = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' No range check; the constructor sets 1.
    ''' </summary>
    Private mAdjustCenterDistance As Short
    Property AdjustCenterDistance() As Short
        Get
            AdjustCenterDistance = mAdjustCenterDistance
        End Get
        Set(ByVal value As Short)
            mAdjustCenterDistance = value
        End Set
    End Property

    Private mPower As Double
    Property Power() As Double
        Get
            Power = mPower
        End Get
        Set(ByVal Value As Double)
            ' Power, torque, speed, belt pitch length, center distances and transmission ratios
            ' all share this guard. A value of zero or less is dropped and the earlier value
            ' stays.
            If Value > 0 Then
                mPower = Value
            End If
        End Set
    End Property

    Private mTorque As Double
    Property Torque() As Double
        Get
            Torque = mTorque
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mTorque = Value
            End If
        End Set
    End Property

    Private mSpeed As Double
    Property Speed() As Double
        Get
            Speed = mSpeed
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mSpeed = Value
            End If
        End Set
    End Property

    Private mEfficiency As Double
    Property Efficiency() As Double
        Get
            Efficiency = mEfficiency
        End Get
        Set(ByVal Value As Double)
            ' Kept only in the half-open range (0, 1]. For example, 0.92 and 1 are stored, while 0
            ' or 1.05 are ignored. And does not short-circuit, so both comparisons are evaluated
            ' every time.
            If Value > 0 And Value <= 1 Then
                mEfficiency = Value
            End If
        End Set
    End Property

    Private mBeltPitchLength As Double
    Property BeltPitchLength() As Double
        Get
            BeltPitchLength = mBeltPitchLength
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mBeltPitchLength = Value
            End If
        End Set
    End Property

    Private mServiceFactor As Double
    Property ServiceFactor() As Double
        Get
            ServiceFactor = mServiceFactor
        End Get
        Set(ByVal Value As Double)
            ' Kept only when above 0 and at most 4. For example, 1.5 is stored and 4.5 is dropped,
            ' leaving the previous factor.
            If Value > 0 And Value <= 4 Then
                mServiceFactor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code with no range check, default 124. modFillArrays builds the list of designations
    ''' for a section from that section's _DES column.
    ''' </summary>
    Private mBeltDesignation As Integer
    Property BeltDesignation() As Integer
        Get
            BeltDesignation = mBeltDesignation
        End Get
        Set(ByVal Value As Integer)
            mBeltDesignation = Value
        End Set
    End Property

    ''' <summary>
    ''' One center distance per pulley pair (1–2, 1–3, 2–3). Each has the positive-only guard.
    ''' </summary>
    Private mCenterDistance_1_2 As Double
    Property CenterDistance_1_2() As Double
        Get
            CenterDistance_1_2 = mCenterDistance_1_2
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mCenterDistance_1_2 = Value
            End If
        End Set
    End Property

    Private mCenterDistance_1_3 As Double
    Property CenterDistance_1_3() As Double
        Get
            CenterDistance_1_3 = mCenterDistance_1_3
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mCenterDistance_1_3 = Value
            End If
        End Set
    End Property
    Private mCenterDistance_2_3 As Double
    Property CenterDistance_2_3() As Double
        Get
            CenterDistance_2_3 = mCenterDistance_2_3
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mCenterDistance_2_3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ratio inputs exist only for pairs 1–2 and 1–3. There is no 2–3 ratio field.
    ''' </summary>
    Private mTransmissionRatio_1_2 As Double
    Property TransmissionRatio_1_2() As Double
        Get
            TransmissionRatio_1_2 = mTransmissionRatio_1_2
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then
                mTransmissionRatio_1_2 = Value
            End If
        End Set
    End Property

    Private mTransmissionRatio_1_3 As Double
    Property TransmissionRatio_1_3() As Double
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
    ''' From here on, the Result properties have no validation, so zero and negative values are
    ''' accepted. Each starts at 0 until something writes to it.
    ''' </summary>
    Private mCenterDistanceResult_1_2 As Double
    Property CenterDistanceResult_1_2() As Double
        Get
            CenterDistanceResult_1_2 = mCenterDistanceResult_1_2
        End Get
        Set(ByVal Value As Double)
            mCenterDistanceResult_1_2 = Value
        End Set
    End Property

    Private mCenterDistanceResult_1_3 As Double
    Property CenterDistanceResult_1_3() As Double
        Get
            CenterDistanceResult_1_3 = mCenterDistanceResult_1_3
        End Get
        Set(ByVal Value As Double)
            mCenterDistanceResult_1_3 = Value
        End Set
    End Property

    Private mCenterDistanceResult_2_3 As Double
    Property CenterDistanceResult_2_3() As Double
        Get
            CenterDistanceResult_2_3 = mCenterDistanceResult_2_3
        End Get
        Set(ByVal Value As Double)
            mCenterDistanceResult_2_3 = Value
        End Set
    End Property

    ''' <summary>
    ''' The corrected center distances are separate fields from the CenterDistanceResult values, so
    ''' writing one pair member never changes the other.
    ''' </summary>
    Private mCorrectedCenterDistanceResult_1_2 As Double
    Property CorrectedCenterDistanceResult_1_2() As Double
        Get
            CorrectedCenterDistanceResult_1_2 = mCorrectedCenterDistanceResult_1_2
        End Get
        Set(ByVal value As Double)
            mCorrectedCenterDistanceResult_1_2 = value
        End Set
    End Property

    Private mCorrectedCenterDistanceResult_1_3 As Double
    Property CorrectedCenterDistanceResult_1_3() As Double
        Get
            CorrectedCenterDistanceResult_1_3 = mCorrectedCenterDistanceResult_1_3
        End Get
        Set(ByVal value As Double)
            mCorrectedCenterDistanceResult_1_3 = value
        End Set
    End Property

    Private mCorrectedCenterDistanceResult_2_3 As Double
    Property CorrectedCenterDistanceResult_2_3() As Double
        Get
            CorrectedCenterDistanceResult_2_3 = mCorrectedCenterDistanceResult_2_3
        End Get
        Set(ByVal value As Double)
            mCorrectedCenterDistanceResult_2_3 = value
        End Set
    End Property


    ''' <summary>
    ''' There are transmission ratio results only for pairs 1–2 and 1–3, matching the two ratio
    ''' inputs above.
    ''' </summary>
    Private mTransmissionRatioResult_1_2 As Double
    Property TransmissionRatioResult_1_2() As Double
        Get
            TransmissionRatioResult_1_2 = mTransmissionRatioResult_1_2
        End Get
        Set(ByVal Value As Double)
            mTransmissionRatioResult_1_2 = Value
        End Set
    End Property

    Private mTransmissionRatioResult_1_3 As Double
    Property TransmissionRatioResult_1_3() As Double
        Get
            TransmissionRatioResult_1_3 = mTransmissionRatioResult_1_3
        End Get
        Set(ByVal Value As Double)
            mTransmissionRatioResult_1_3 = Value
        End Set
    End Property

    Private mDesignPowerResult As Double
    Property DesignPowerResult() As Double
        Get
            DesignPowerResult = mDesignPowerResult
        End Get
        Set(ByVal Value As Double)
            mDesignPowerResult = Value
        End Set
    End Property

    Private mPowerToBeTransmitedResult As Double
    Property PowerToBeTransmitedResult() As Double
        Get
            PowerToBeTransmitedResult = mPowerToBeTransmitedResult
        End Get
        Set(ByVal Value As Double)
            mPowerToBeTransmitedResult = Value
        End Set
    End Property

    Private mCalculatedBeltPitchLengthResult As Double
    Property CalculatedBeltPitchLengthResult() As Double
        Get
            CalculatedBeltPitchLengthResult = mCalculatedBeltPitchLengthResult
        End Get
        Set(ByVal Value As Double)
            mCalculatedBeltPitchLengthResult = Value
        End Set
    End Property

    Private mStandardBeltPitchLengthResult As Double
    Property StandardBeltPitchLengthResult() As Double
        Get
            StandardBeltPitchLengthResult = mStandardBeltPitchLengthResult
        End Get
        Set(ByVal Value As Double)
            mStandardBeltPitchLengthResult = Value
        End Set
    End Property

    Private mCicumferentialValocityResult As Double
    Property CicumferentialValocityResult() As Double
        Get
            CicumferentialValocityResult = mCicumferentialValocityResult
        End Get
        Set(ByVal Value As Double)
            mCicumferentialValocityResult = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer, unlike most results here, which are Double. A fractional value assigned to it is
    ''' converted to a whole number on assignment.
    ''' </summary>
    Private mNoOfTeethOnBeltResult As Integer
    Property NoOfTeethOnBeltResult() As Integer
        Get
            NoOfTeethOnBeltResult = mNoOfTeethOnBeltResult
        End Get
        Set(ByVal Value As Integer)
            mNoOfTeethOnBeltResult = Value
        End Set
    End Property

    ''' <summary>
    ''' Also an Integer result, in the same style as the BeltDesignation input.
    ''' </summary>
    Private mStandardBeltLengthDesignationResult As Integer
    Property StandardBeltLengthDesignationResult() As Integer
        Get
            StandardBeltLengthDesignationResult = mStandardBeltLengthDesignationResult
        End Get
        Set(ByVal Value As Integer)
            mStandardBeltLengthDesignationResult = Value
        End Set
    End Property

    Private mTeethInMeshFactorResult As Double
    Property TeethInMeshFactorResult() As Double
        Get
            TeethInMeshFactorResult = mTeethInMeshFactorResult
        End Get
        Set(ByVal Value As Double)
            mTeethInMeshFactorResult = Value
        End Set
    End Property

    Private mTeethInMeshResult As Double
    Property TeethInMeshResult() As Double
        Get
            TeethInMeshResult = mTeethInMeshResult
        End Get
        Set(ByVal Value As Double)
            mTeethInMeshResult = Value
        End Set
    End Property

    Private mWidthFactorResult As Double
    Property WidthFactorResult() As Double
        Get
            WidthFactorResult = mWidthFactorResult
        End Get
        Set(ByVal Value As Double)
            mWidthFactorResult = Value
        End Set
    End Property

    Private mTangentialForceResult As Double
    Property TangentialForceResult() As Double
        Get
            TangentialForceResult = mTangentialForceResult
        End Get
        Set(ByVal Value As Double)
            mTangentialForceResult = Value
        End Set
    End Property

    Private mCentrifugalForceResult As Double
    Property CentrifugalForceResult() As Double
        Get
            CentrifugalForceResult = mCentrifugalForceResult
        End Get
        Set(ByVal Value As Double)
            mCentrifugalForceResult = Value
        End Set
    End Property

    Private mTotalTensileForceResult As Double
    Property TotalTensileForceResult() As Double
        Get
            TotalTensileForceResult = mTotalTensileForceResult
        End Get
        Set(ByVal Value As Double)
            mTotalTensileForceResult = Value
        End Set
    End Property

    Private mTableLoadResult As Double
    Property TableLoadResult() As Double
        Get
            TableLoadResult = mTableLoadResult
        End Get
        Set(ByVal Value As Double)
            mTableLoadResult = Value
        End Set
    End Property

    Private mCalculatedLoadResult As Double
    Property CalculatedLoadResult() As Double
        Get
            CalculatedLoadResult = mCalculatedLoadResult
        End Get
        Set(ByVal Value As Double)
            mCalculatedLoadResult = Value
        End Set
    End Property

    Private mAllowableLoadResult As Double
    Property AllowableLoadResult() As Double
        Get
            AllowableLoadResult = mAllowableLoadResult
        End Get
        Set(ByVal Value As Double)
            mAllowableLoadResult = Value
        End Set
    End Property

    Private mPowerRatingOfBeltResult As Double
    Property PowerRatingOfBeltResult() As Double
        Get
            PowerRatingOfBeltResult = mPowerRatingOfBeltResult
        End Get
        Set(ByVal Value As Double)
            mPowerRatingOfBeltResult = Value
        End Set
    End Property

    Private mBeltPitchResult As Double
    Property BeltPitchResult() As Double
        Get
            BeltPitchResult = mBeltPitchResult
        End Get
        Set(ByVal Value As Double)
            mBeltPitchResult = Value
        End Set
    End Property

    Private mToothAngleResult As Double
    Property ToothAngleResult() As Double
        Get
            ToothAngleResult = mToothAngleResult
        End Get
        Set(ByVal Value As Double)
            mToothAngleResult = Value
        End Set
    End Property

    Private mToothHeightResult As Double
    Property ToothHeightResult() As Double
        Get
            ToothHeightResult = mToothHeightResult
        End Get
        Set(ByVal Value As Double)
            mToothHeightResult = Value
        End Set
    End Property

    Private mToothTopWidthResult As Double
    Property ToothTopWidthResult() As Double
        Get
            ToothTopWidthResult = mToothTopWidthResult
        End Get
        Set(ByVal Value As Double)
            mToothTopWidthResult = Value
        End Set
    End Property

    Private mToothTopFilletRadiusResult As Double
    Property ToothTopFilletRadiusResult() As Double
        Get
            ToothTopFilletRadiusResult = mToothTopFilletRadiusResult
        End Get
        Set(ByVal Value As Double)
            mToothTopFilletRadiusResult = Value
        End Set
    End Property

    Private mToothRootFilletRadiusResult As Double
    Property ToothRootFilletRadiusResult() As Double
        Get
            ToothRootFilletRadiusResult = mToothRootFilletRadiusResult
        End Get
        Set(ByVal Value As Double)
            mToothRootFilletRadiusResult = Value
        End Set
    End Property

    Private mTotalBeltHeightResult As Double
    Property TotalBeltHeightResult() As Double
        Get
            TotalBeltHeightResult = mTotalBeltHeightResult
        End Get
        Set(ByVal Value As Double)
            mTotalBeltHeightResult = Value
        End Set
    End Property

    Private mGrooveBottomWidthResult As Double
    Property GrooveBottomWidthResult() As Double
        Get
            GrooveBottomWidthResult = mGrooveBottomWidthResult
        End Get
        Set(ByVal Value As Double)
            mGrooveBottomWidthResult = Value
        End Set
    End Property

    Private mGrooveDepthResult As Double
    Property GrooveDepthResult() As Double
        Get
            GrooveDepthResult = mGrooveDepthResult
        End Get
        Set(ByVal Value As Double)
            mGrooveDepthResult = Value
        End Set
    End Property

    Private mGrooveAngleResult As Double
    Property GrooveAngleResult() As Double
        Get
            GrooveAngleResult = mGrooveAngleResult
        End Get
        Set(ByVal Value As Double)
            mGrooveAngleResult = Value
        End Set
    End Property

    Private mMaxInsideRootFilletRadiusResult As Double
    Property MaxInsideRootFilletRadiusResult() As Double
        Get
            MaxInsideRootFilletRadiusResult = mMaxInsideRootFilletRadiusResult
        End Get
        Set(ByVal Value As Double)
            mMaxInsideRootFilletRadiusResult = Value
        End Set
    End Property

    Private mMaxOutsideRootFilletRadiusResult As Double
    Property MaxOutsideRootFilletRadiusResult() As Double
        Get
            MaxOutsideRootFilletRadiusResult = mMaxOutsideRootFilletRadiusResult
        End Get
        Set(ByVal Value As Double)
            mMaxOutsideRootFilletRadiusResult = Value
        End Set
    End Property

    Private mNominalPulleyWidthResult As Double
    Property NominalPulleyWidthResult() As Double
        Get
            NominalPulleyWidthResult = mNominalPulleyWidthResult
        End Get
        Set(ByVal Value As Double)
            mNominalPulleyWidthResult = Value
        End Set
    End Property

    Private mFlangedPulleyWidthResult As Double
    Property FlangedPulleyWidthResult() As Double
        Get
            FlangedPulleyWidthResult = mFlangedPulleyWidthResult
        End Get
        Set(ByVal Value As Double)
            mFlangedPulleyWidthResult = Value
        End Set
    End Property

    Private mUnflangedPulleyWidthResult As Double
    Property UnflangedPulleyWidthResult() As Double
        Get
            UnflangedPulleyWidthResult = mUnflangedPulleyWidthResult
        End Get
        Set(ByVal Value As Double)
            mUnflangedPulleyWidthResult = Value
        End Set
    End Property

    ''' <summary>
    ''' The order of steps matters here. The owned objects must exist before the guide is configured
    ''' and before pulley properties are written. All scalar defaults go into the backing fields
    ''' rather than through the property setters.
    ''' </summary>
    Public Sub New()
        ''Objects of classes created in constructor of same class(here SEERSyncBelt) 
        ''get instantiated when main class(here SEERSyncBelt) is instantiated
        mUOM = New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
        ' The guide is created before its four enum choices are assigned below. Writing those
        ' choices into a Nothing reference would throw.
        mGuide = New SEERSyncBeltGuide
        ' An upper bound of 2 gives three elements. Each starts as Nothing until the loop below
        ' fills it.
        ReDim mPulley(2)

        'This is for unit of measure setting
        mUOM.GetActiveDocumentUOM()

        ''Solve Guide dialog default values
        mGuide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnCenterDistance
        ' Together with the design criteria above, these are the four default solve-guide choices
        ' a new belt starts with.
        mGuide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculatePower
        mGuide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnTransmissionRatio
        mGuide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.No
        Dim ctr As Short
        ' UBound reads the array's bound, so the loop follows any change to the ReDim size. Every
        ' slot must hold an object before the NumberOfTeeth and MountingHoleDia writes below, or
        ' those writes raise NullReferenceException.
        For ctr = 0 To UBound(mPulley)
            mPulley(ctr) = New SEERPulley
        Next
     
        'Class SEERSyncBelt initialised
        mNumberOfPullys = 2
        mSection = 11 ' Section L
        mBeltDesignation = 124
        ' These writes go through SEERPulley's setter, so only positive tooth counts take effect;
        ' 10, 20 and 30 all pass.
        mPulley(0).NumberOfTeeth = 10
        mPulley(1).NumberOfTeeth = 20
        mPulley(2).NumberOfTeeth = 30

        ''''''''UTSP-1289/UTSP-973:  Added default values for Center Distance & Transmission Ratio for design criteria=based on transmission ratio & design method=standard centre distance
        mCenterDistance_1_2 = 0.2
        mCenterDistance_1_3 = 0.3
        mCenterDistance_2_3 = 0.25
        '''''''If mBeltPitchLength changes then change mCenter_2_3 because mCenter_2_3 calculation depends on mBeltPitchLength

        mBeltPitchLength = 0.09144
        ' Backing fields are written directly, so no setter check (positivity, efficiency at most
        ' 1, service factor at most 4) runs here. Each default value still lies within its
        ' setter's range.
        mPower = 1000
        mTorque = 0.6
        ' (2π / 60) × 1000 ≈ 104.72, which is 1000 revolutions per minute expressed in radians per
        ' second.
        mSpeed = (((2 * Math.PI) / 60) * 1000)
        mEfficiency = 0.92
        ' 1.0# is a Double literal. The value 1 lies inside the service factor's (0, 4] range.
        mServiceFactor = 1.0#
        ' The default of 1 is written with no check, because this setter has none.
        mAdjustCenterDistance = 1
        ' These writes use SEERPulley's positive-only setter; 0.01, 0.02 and 0.03 are all kept.
        mPulley(0).MountingHoleDia = 0.01
        mPulley(1).MountingHoleDia = 0.02
        mPulley(2).MountingHoleDia = 0.03

        ''''''''UTSP-1289/UTSP-973:  Added default values for Transmission ratio with design criteria=based on Design method =to center distance
        mTransmissionRatio_1_2 = 1
        ' Pair 1–2 defaults to ratio 1 and pair 1–3 to ratio 2. Both are positive, so they would
        ' also pass the ratio setters' guard.
        mTransmissionRatio_1_3 = 2



    End Sub


End Class
End Namespace
