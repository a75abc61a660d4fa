' Sizes a worm and worm-gear pair and rates it under one of several calculation methods chosen by
' stdChoosen. Calculate opens a database connection and routes the inputs to one of two
' preparation routines, depending on whether the axial module or the center distance is the
' unknown. Each preparation routine derives speeds, torques and power, finds the missing value
' from a table or a formula, then runs the rating routine for the chosen method. The rating
' routines and Power_Rating pass results through a large set of module-level fields instead of
' arguments, so they depend on running in that order. GetOutputsAll copies those fields into the
' output structure, writes 0 for any infinite or NaN value, adds geometry checks and attaches the
' accumulated failure codes.
Imports System.Data.SQLite
Imports System.Math
Imports PriteRa.WormGear
''' <summary>
''' All state lives in module-level fields, and a calculation is a sequence of calls that hand
''' results to each other through them. Each call to Calculate overwrites the fields its path
''' touches. A field the chosen path does not assign keeps its value from the previous call and is
''' still copied into the output; for example, DIN-only factors remain after a later ANSI run.
''' </summary>
Module WormGearCal

    ' Const values 
    Const PI As Double = 3.141592653589793
    ''' <summary>
    ''' FailureNumber holds the code of the most recent failed check, and FailureString collects
    ''' every code as text followed by "##". Codes are 1 bending, 2 deflection, 3 power rating below
    ''' design power, 4 temperature factor, 5 pitting and 6 mounting hole larger than the gear root
    ''' diameter. Both are reset only at the start of Calculate.
    ''' </summary>
    Dim FailureNumber As Integer
    Dim FailureString As String
    Dim str1 As String
    Dim str2 As String
    Dim str3 As String
    Dim Tempstr1 As String
    Dim Tempstr2 As String
    Dim Tempstr3 As String
    ''' <summary>
    ''' Converts numbers from the local decimal format for the SQL parameters. It is created here
    ''' and again in each Calculate, then set to Nothing in Calculate's Finally block, so the table
    ''' lookups in the prep routines work only while a Calculate call is running.
    ''' </summary>
    Dim regionalObj As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

    ''' <summary>
    ''' Used only by prepWormGear_Module for its lookup. DataSet1 is cleared before each fill so
    ''' rows from an earlier call don't accumulate. prepWormGear_CenterDistance declares locals with
    ''' the same names and leaves these alone.
    ''' </summary>
    Private DataAdapter1 As New SQLiteDataAdapter
    Private DataSet1 As New DataSet
    Private SqlCommand As New SQLiteCommand

    ''' <summary>
    ''' Intermediate values of the rating routines: dedendums, bearing reactions, moments, candidate
    ''' torques, and DIN friction and load terms. Temp_V1 to Temp_V3 are reused as scratch for many
    ''' unrelated formulas, so each value is valid only until the next assignment.
    ''' </summary>
    Dim StdCenterDistance As Double
    Dim Cal_Addendum As Double
    Dim Cal_WormDedendum As Double
    Dim Cal_WormGearDedendum As Double
    Dim ModulusOFElastcity As Double
    Dim MomentOfInertia As Double
    Dim Cal_WormFaceWidth As Double
    Dim Worm_WormGearFaceWidth As Double
    Dim Cal_BearingReationA As Double
    Dim Cal_BearingReationB As Double
    Dim Cal_Moment As Double
    Dim Cal_MomentA As Double
    Dim Cal_MomentB As Double
    Dim Cal_MinTorqueWear_1 As Double
    Dim Cal_MinTorqueStrength_1 As Double
    Dim Cal_MinTorqueWear_2 As Double
    Dim Cal_MinTorqueStrength_2 As Double
    Dim Cal_PStarM As Double
    Dim Cal_HStar As Double
    Dim Cal_ERed As Double
    Dim ModElasticity_Worm As Double
    Dim ModElasticity_WormGear As Double
    Dim Cal_CoeFrictionOT As Double
    Dim Temp_V1 As Double
    Dim Temp_V2 As Double
    Dim Temp_V3 As Double

    ''' <summary>
    ''' Result fields, filled by the calculation routines and read by GetOutputsAll. Power_Rating
    ''' recomputes the pitch diameters, sliding velocity and rubbing speed that the rating routine
    ''' has already set, using the same formulas, so the stored values agree.
    ''' </summary>
    Dim out_WormDiaQuotient As Double
    Dim out_CenterDistance As Double
    Dim out_ActTransmissionRatio As Double
    Dim out_FundTranmissionRatio As Double
    Dim out_AxialModule As Double
    Dim out_NormalModule As Double
    Dim out_WormTeeth As Double
    Dim out_WormPitchDiameter As Double
    Dim out_WormOutsideDiameter As Double
    Dim out_WormBaseCircleDiameter As Double
    Dim out_WormRootDiameter As Double
    Dim out_Wormlength As Double
    Dim out_LeadAngleOfWorm As Double
    Dim out_LeadOfWorm As Double
    Dim out_WormHelixAngle As Double
    Dim out_WormAxialPitch As Double
    Dim out_WormGearTeeth As Double
    Dim out_WormGearPitchDiameter As Double
    Dim out_WormGearOutsideDiameter As Double
    Dim out_WormGearBaseCircleDiameter As Double
    Dim out_WormGearRootDiameter As Double
    Dim out_WormGearThroatDiameter As Double
    Dim out_WormGearUnitCorrection As Double
    Dim out_LeadAngleOfWormGear As Double
    Dim out_WormGearHelixAngle As Double
    Dim out_WormGearWidth As Double
    Dim out_CircumferentialVelocity As Double
    Dim out_SlidingVelocity As Double
    Dim out_RubbingSpeed As Double
    Dim out_DesignPower As Double
    Dim out_InputPower As Double
    Dim out_WormSpeed As Double
    Dim out_WormTorque As Double
    Dim out_WormGearSpeed As Double
    Dim out_WormGearTorque As Double
    Dim out_NormalForce As Double
    Dim out_WormGearTangetialForce As Double
    Dim out_RadialForce As Double
    Dim out_WormGearThrustForce As Double
    Dim out_WormGearSeparatingForce As Double
    Dim out_FactorOfSafetyPitting As Double
    Dim out_FactorOfSafetyBending As Double
    Dim out_FactorOfSafetyDeflection As Double
    Dim out_WormBendingStress As Double
    Dim out_AllowableWormBendingStress As Double
    Dim out_WormGearContactStress As Double
    Dim out_AllowableWormGearContactStress As Double
    Dim out_EquivalentLoad As Double
    Dim out_WormDeflection As Double
    Dim out_AllowableWormDeflection As Double
    Dim out_StrengthCheck As Short
    Dim out_NormalRatingWear As Double
    Dim out_NormalRatingStrength As Double
    Dim out_MinPermissibleTorqueWear As Double
    Dim out_MinPermissibleTorqueStrength As Double
    Dim out_PowerRatingWormGear As Double
    Dim out_CoefficientOfFriction As Double
    Dim out_EfficiencyWormDriving As Double
    Dim out_EfficiencywormGearDriving As Double
    Dim out_WormBendingStressFactor As Double
    Dim out_WormGearBendingStressFactor As Double
    Dim out_WormSurfaceStressFactor As Double
    Dim out_WormGearSurfaceStressFactor As Double
    Dim out_WormSpeedFactorWear As Double
    Dim out_WormGearSpeedFactorWear As Double
    Dim out_WormSpeedFactorStrength As Double
    Dim out_WormGearSpeedFactorStrength As Double
    Dim out_WearLifeFactor As Double
    Dim out_StrengthLifeFactor As Double
    Dim out_ZoneFactor As Double
    Dim out_LocationFactorEquivalentLoad As Double
    Dim out_TemperatureSafetyFactor As Double
    Dim out_MinCenterDistance As Double
    Dim out_FactorK1 As Double
    Dim out_FactorK2 As Double
    Dim out_FanFactorKf As Double
    Dim out_DutyFactorDf As Double
    Dim out_MaterialFactorK3 As Double
    Dim out_Factorfz As Double
    Dim out_FactorC As Double
    Dim out_TipReliefRadius As Double
    Dim out_RootReliefRadius As Double
    Dim out_AxialTooththickness As Double
    Dim out_NormalToothThickness As Double
    Dim out_WormAddendum As Double
    Dim out_WormDedendum As Double
    Dim Out_RunningClearance As Double
    Dim out_WormGearAddendum As Double
    Dim Out_DepthOfWormThread As Double
    Dim out_BendingStressFactor As Double
    Dim out_GeometryFactor As Double
    Dim out_MaterialFactor As Double
    Dim out_RoughnessFactor As Double
    Dim out_LubricantFactor As Double
    Dim out_VelocityFactor As Double
    Dim out_ContactStressFactor As Double
    Dim out_OilFactor As Double
    Dim out_ContactRatioFactor As Double
    Dim out_FormFactor As Double
    Dim out_HelixAngleFactor As Double
    Dim out_LifeFactor As Double


    ''' <summary>
    ''' Entry point. DGeometryParametersFlag decides which value is unknown: with 0, Col_1 goes as
    ''' center distance to prepWormGear_Module; with 1, Col_1 goes as axial module to
    ''' prepWormGear_CenterDistance. DDesigMethodFlag picks the lookup table and how Col_2 is
    ''' routed. If the connection can't be opened or any exception is raised, the function ends
    ''' without setting a result, and the caller receives the default value of the return type.
    ''' </summary>
    Public Function Calculate(ByVal stdChoosen As Short, ByVal DGeometryParametersFlag As Short, ByVal DDesigMethodFlag As Short, ByVal DLoadFlag As Short, ByVal DDriverFlag As Short, ByVal DWithFanFlag As Short, ByVal DOilCoolingflag As Short, ByVal DLubCoolFlag As Short, ByVal ToothForm As Short, ByVal WormDiaQuotient As Double, ByVal TransmissionRatio As Double, ByVal Col_1 As Double, ByVal Col_2 As Double, ByVal WormTeeth As Double, ByVal WormGearTeeth As Double, ByVal UnitCorrection As Double, ByVal PressureAngle As Double, ByVal LeadAngleDirection As Short, ByVal Power As Double, ByVal Speed As Double, ByVal Torque As Double, ByVal Efficiency As Double, ByVal RunningPeriod As Double, ByVal RunningTime As Double, ByVal TotalRunningTime As Double, ByVal ServiceFactor As Double, ByVal BearingSpan As Double, ByVal DistFromPitchPointSupport As Double, ByVal UlitimateTensileStrength As Double, ByVal WormGearMountingHoleDia As Double, ByVal WormSurfaceStressFactor As Double, ByVal WormGearSurfaceStressFactor As Double, ByVal WormBendingStressFactor As Double, ByVal WormGearBendingStressFactor As Double, ByVal MaterialCombID As String, ByVal Factor_Y As Double, ByVal Factor_K3 As Double, ByVal Factor_Yw As Double, ByVal E_red As Double, ByVal Mat_ContactStress As Double, ByVal Mat_BendingStress As Double, ByVal DChkUserInput As Boolean) As clsWormGearC.Struct_WormGearOutputs

        Dim cWormDiaQuotient As Double ' Diametral Quotient also called as Worm Diameter Coefficient
        Dim cCenterDistance As Double ' Center Distance / Axial module
        Dim cTransmissionRatio As Double

        Try
            ' Object Declaration _________________
            regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            ' A new database object and connection are made on every call. The prep routines bind
            ' their SQL command to rado, so it must be open before they run. stdChoosen is also
            ' handed to OpenConnection.
            WormGearInterpolation.dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")
            WormGearInterpolation.rado = WormGearInterpolation.dbObj.OpenConnection(stdChoosen)

            ' Reset only here. Every check below appends to FailureString.
            FailureString = ""
            FailureNumber = 0

            ' When OpenConnection returns Nothing, the calculation stops before any field is
            ' written. The Finally block below still runs.
            If (IsNothing(WormGearInterpolation.rado)) Then
                If Not IsNothing(WormGearInterpolation.rado) AndAlso WormGearInterpolation.rado.State = ConnectionState.Open Then
                    WormGearInterpolation.rado.Close()
                End If
                Exit Function
            End If

            ' Col_1 and Col_2 change meaning with the two flags. Col_1 is the center distance when
            ' DGeometryParametersFlag is 0 and the axial module when it is 1.
            If (DGeometryParametersFlag = 0) Then ' Diametral Quotient
                If (DDesigMethodFlag = 0) Then ' What is given - Vm
                    out_WormTeeth = WormTeeth
                    out_WormGearTeeth = WormGearTeeth

                    cCenterDistance = Col_1
                    cWormDiaQuotient = Col_2

                    ' Argument order matters here. WormDiaQuotient fills the cWormDiaQuotient
                    ' slot, and Col_2 (held in the local cWormDiaQuotient) fills the
                    ' cTransmissionRatio slot of prepWormGear_Module. So with design method 0,
                    ' Col_2 acts as the transmission ratio and the TransmissionRatio argument is
                    ' not passed on.
                    prepWormGear_Module(stdChoosen, DLubCoolFlag, DLoadFlag, DDriverFlag, DWithFanFlag, DOilCoolingflag, DDesigMethodFlag, ToothForm, WormDiaQuotient, cWormDiaQuotient, WormTeeth, WormGearTeeth, UnitCorrection, cCenterDistance, PressureAngle, LeadAngleDirection, Power, Speed, Torque, Efficiency, RunningPeriod, RunningTime, TotalRunningTime, ServiceFactor, BearingSpan, DistFromPitchPointSupport, UlitimateTensileStrength, WormSurfaceStressFactor, WormGearSurfaceStressFactor, WormBendingStressFactor, WormGearBendingStressFactor, MaterialCombID, Factor_Y, Factor_K3, Factor_Yw, E_red, Mat_ContactStress, Mat_BendingStress, DChkUserInput)

                ElseIf (DDesigMethodFlag = 1) Then
                    out_WormTeeth = WormTeeth
                    out_WormGearTeeth = WormGearTeeth

                    cCenterDistance = Col_1 ' Col_2 => cTransmissionRatio

                    cTransmissionRatio = Col_2

                    ' With design method 1 the roles swap. Col_2 (the local cTransmissionRatio)
                    ' lands in the diameter quotient slot, TransmissionRatio lands in the ratio
                    ' slot, and WormDiaQuotient is not passed on.
                    prepWormGear_Module(stdChoosen, DLubCoolFlag, DLoadFlag, DDriverFlag, DWithFanFlag, DOilCoolingflag, DDesigMethodFlag, ToothForm, cTransmissionRatio, TransmissionRatio, WormTeeth, WormGearTeeth, UnitCorrection, cCenterDistance, PressureAngle, LeadAngleDirection, Power, Speed, Torque, Efficiency, RunningPeriod, RunningTime, TotalRunningTime, ServiceFactor, BearingSpan, DistFromPitchPointSupport, UlitimateTensileStrength, WormSurfaceStressFactor, WormGearSurfaceStressFactor, WormBendingStressFactor, WormGearBendingStressFactor, MaterialCombID, Factor_Y, Factor_K3, Factor_Yw, E_red, Mat_ContactStress, Mat_BendingStress, DChkUserInput)

                End If

            ElseIf (DGeometryParametersFlag = 1) Then ' Center Distance / Axial Module
                If (DDesigMethodFlag = 0) Then
                    out_WormTeeth = WormTeeth
                    out_WormGearTeeth = WormGearTeeth

                    cCenterDistance = Col_1
                    cWormDiaQuotient = Col_2

                    ' Same slot mapping as the method 0 call above, but Col_1 reaches
                    ' prepWormGear_CenterDistance through its cModule parameter. Here it is the
                    ' axial module, and the center distance is the value that gets found.
                    prepWormGear_CenterDistance(stdChoosen, DLubCoolFlag, DLoadFlag, DDriverFlag, DWithFanFlag, DOilCoolingflag, DDesigMethodFlag, ToothForm, WormDiaQuotient, cWormDiaQuotient, WormTeeth, WormGearTeeth, UnitCorrection, cCenterDistance, PressureAngle, LeadAngleDirection, Power, Speed, Torque, Efficiency, RunningPeriod, RunningTime, TotalRunningTime, ServiceFactor, BearingSpan, DistFromPitchPointSupport, UlitimateTensileStrength, WormSurfaceStressFactor, WormGearSurfaceStressFactor, WormBendingStressFactor, WormGearBendingStressFactor, MaterialCombID, Factor_Y, Factor_K3, Factor_Yw, E_red, Mat_ContactStress, Mat_BendingStress, DChkUserInput)

                ElseIf (DDesigMethodFlag = 1) Then
                    out_WormTeeth = WormTeeth
                    out_WormGearTeeth = WormGearTeeth

                    cCenterDistance = Col_1
                    cTransmissionRatio = Col_2

                    ' Method 1 mapping as in the module branch: Col_2 becomes the diameter
                    ' quotient, TransmissionRatio the ratio and Col_1 the axial module.
                    prepWormGear_CenterDistance(stdChoosen, DLubCoolFlag, DLoadFlag, DDriverFlag, DWithFanFlag, DOilCoolingflag, DDesigMethodFlag, ToothForm, cTransmissionRatio, TransmissionRatio, WormTeeth, WormGearTeeth, UnitCorrection, cCenterDistance, PressureAngle, LeadAngleDirection, Power, Speed, Torque, Efficiency, RunningPeriod, RunningTime, TotalRunningTime, ServiceFactor, BearingSpan, DistFromPitchPointSupport, UlitimateTensileStrength, WormSurfaceStressFactor, WormGearSurfaceStressFactor, WormBendingStressFactor, WormGearBendingStressFactor, MaterialCombID, Factor_Y, Factor_K3, Factor_Yw, E_red, Mat_ContactStress, Mat_BendingStress, DChkUserInput)

                End If
            End If

            ' GetOutputsAll reads the fields just filled. The mounting hole diameter is used only
            ' there, for the root diameter check.
            Return GetOutputsAll(WormGearMountingHoleDia)

        Catch ex As Exception
            ' Any exception raised by the prep routines, the rating routines or GetOutputsAll ends
            ' the call here. The Finally block still closes the connection.
            Exit Function

        Finally
            ' Runs on every exit path. Clearing rado, regionalObj and dbObj means the prep
            ' routines' SQL lookups and regional conversions depend on Calculate having set these
            ' up just before.
            If Not IsNothing(WormGearInterpolation.rado) AndAlso WormGearInterpolation.rado.State = ConnectionState.Open Then
                WormGearInterpolation.rado.Close()
            End If
            WormGearInterpolation.rado = Nothing
            regionalObj = Nothing
            WormGearInterpolation.dbObj = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Used when the center distance is known and the axial module is wanted. It fills speeds,
    ''' torques and powers from two of the three load values, stores quotient, center distance and
    ''' ratio, and gets the module from a table (cChkUserInput False) or from the center-distance
    ''' formula (True). It then runs the rating routine for stdChoosen.
    ''' </summary>
    Public Function prepWormGear_Module(ByVal stdChoosen As Short, ByVal cLubCoolFlag As Short, ByVal cLoadFlag As Short, ByVal cDriverFlag As Short, ByVal cDWithFanFlag As Short, ByVal cDOilCoolingflag As Short, ByVal cDesigMethodFlag As Short, ByVal cToothForm As Short, ByVal cWormDiaQuotient As Double, ByVal cTransmissionRatio As Double, ByVal cWormTeeth As Double, ByVal cWormGearTeeth As Double, ByVal cUnitCorrection As Double, ByVal cCenterDistance As Double, ByVal cPressureAngle As Double, ByVal cLeadAngleDirection As Short, ByVal cPower As Double, ByVal cSpeed As Double, ByVal cTorque As Double, ByVal cEfficiency As Double, ByVal cRunningPeriod As Double, ByVal cRunningTime As Double, ByVal cTotalRunningTime As Double, ByVal cServiceFactor As Double, ByVal cBearingSpan As Double, ByVal cDistFromPitchPointSupport As Double, ByVal cUltimateTensileStrength As Double, ByVal cWormSurfaceStressFactor As Double, ByVal cWormGearSurfaceStressFactor As Double, ByVal cWormBendingStressFactor As Double, ByVal cWormGearBendingStressFactor As Double, ByVal cMaterialCombID As String, ByVal cFactor_Y As Double, ByVal cFactor_K3 As Double, ByVal cFactor_Yw As Double, ByVal cE_red As Double, ByVal cMat_ContactStress As Double, ByVal cMat_BendingStress As Double, ByVal cChkUserInput As Boolean)

        ' Load case 0: speed and torque are given. Input power = 2π·n·T / 60000, so 1450 rev/min
        ' and 100 N·m give 911,062 / 60,000 ≈ 15.18 kW. Gear speed is worm speed ÷ ratio and gear
        ' torque is worm torque × ratio, with no efficiency applied, so a ratio of 20 gives 72.5
        ' rev/min and 2000 N·m.
        If (cLoadFlag = 0) Then ' Given(Speed - Torque; Power = ?)
            out_WormSpeed = cSpeed
            out_WormTorque = cTorque
            out_InputPower = 2 * PI * out_WormSpeed * out_WormTorque / (60 * 1000)
            ' Design power is input power times the service factor, for example 15.18 × 1.25 ≈
            ' 18.98. Power_Rating and the ISO/JIS temperature check compare against it.
            out_DesignPower = Val(out_InputPower * cServiceFactor)
            out_WormGearSpeed = out_WormSpeed / cTransmissionRatio
            out_WormGearTorque = out_WormTorque * cTransmissionRatio

        ElseIf (cLoadFlag = 1) Then ' Given(Power - Speed; Torque = ?)
            out_InputPower = cPower
            out_WormSpeed = cSpeed
            ' Load case 1: torque comes from the same relation, T = P·60000 / (2π·n), so 15.18 kW
            ' at 1450 rev/min gives back about 100 N·m. A zero speed makes the torque infinite or
            ' NaN, which GetOutputsAll reports as 0.
            out_WormTorque = out_InputPower * (60 * 1000) / (2 * PI * cSpeed)
            out_DesignPower = Val(out_InputPower * cServiceFactor)
            out_WormGearSpeed = out_WormSpeed / cTransmissionRatio
            out_WormGearTorque = out_WormTorque * cTransmissionRatio

        ElseIf (cLoadFlag = 2) Then ' Given(Power - Torque; Speed=?)
            out_InputPower = cPower
            out_WormTorque = cTorque
            ' Load case 2: speed is solved as n = P·60000 / (2π·T). Any other cLoadFlag value
            ' leaves all six load fields at their values from the previous call.
            out_WormSpeed = out_InputPower * (60 * 1000) / (2 * PI * out_WormTorque)
            out_DesignPower = Val(cPower * cServiceFactor)
            out_WormGearSpeed = out_WormSpeed / cTransmissionRatio
            out_WormGearTorque = out_WormTorque * cTransmissionRatio

        End If

        ' Stored before the lookup because the lookup parameters are read from these fields. The
        ' ISO/JIS and DIN widths and the zone factor in Power_Rating also read out_WormDiaQuotient
        ' directly.
        out_WormDiaQuotient = cWormDiaQuotient
        out_CenterDistance = cCenterDistance
        out_ActTransmissionRatio = cTransmissionRatio

        ' With cChkUserInput False, the module is taken from a stored table keyed by quotient,
        ' ratio and center distance. With True, it is computed from the geometry instead.
        If (cChkUserInput = False) Then

            Dim str1 As String
            Dim str2 As String

            ' The parameters are bound as the strings returned by the regional converter, not as
            ' numbers. A row is found only when q, i and CD compare equal to them exactly; there
            ' is no nearest match and no interpolation.
            str1 = regionalObj.Convert_LocalisedDecimalNumToDecimalNum(out_WormDiaQuotient)
            str2 = regionalObj.Convert_LocalisedDecimalNumToDecimalNum(out_ActTransmissionRatio)


            ' Design method 0 reads WormGear_DiametralQuotient and method 1 reads
            ' WormGear_TransmissionRatio; both are keyed by q, i and CD. Any other flag leaves
            ' Tempstr1 holding the query text from the previous call.
            If (cDesigMethodFlag = 0) Then
                Tempstr1 = "select m from WormGear_DiametralQuotient where q=@q and i=@i and CD=@cd"
            ElseIf (cDesigMethodFlag = 1) Then
                Tempstr1 = "select m from WormGear_TransmissionRatio where q=@q and i=@i and CD=@cd"
            End If

            SqlCommand.Connection = WormGearInterpolation.rado
            SqlCommand.CommandText = Tempstr1
            SqlCommand.Parameters.Clear()
            SqlCommand.Parameters.AddWithValue("@q", str1)
            SqlCommand.Parameters.AddWithValue("@i", str2)
            SqlCommand.Parameters.AddWithValue("@cd", regionalObj.Convert_LocalisedDecimalNumToDecimalNum(out_CenterDistance))
            DataAdapter1.SelectCommand = SqlCommand

            ' Without Clear, Fill would add rows to the result table left from the previous call
            ' in the shared DataSet1.
            DataSet1.Clear()
            DataAdapter1.Fill(DataSet1)

            ' Each matching row overwrites out_AxialModule, so with several matches the last row
            ' wins. With none, out_AxialModule keeps whatever it held before this call.
            For i4 = 0 To (DataSet1.Tables(0).Rows.Count - 1)
                out_AxialModule = DataSet1.Tables(0).Rows(i4).Item(0)
            Next

        ElseIf (cChkUserInput = True) Then

            ' Module from the center distance: m = 2a / (q + z2 + 2x). With a = 100, q = 10, z2 =
            ' 40 and x = 0, this is 200 / 50 = 4.
            out_AxialModule = (2 * cCenterDistance) / (cWormDiaQuotient + (cWormGearTeeth) + (2 * cUnitCorrection))

        End If

        ' Standards 2 and 4 share the ISO/JIS routine. Any other stdChoosen runs no rating
        ' routine, so the geometry and rating fields keep their values from the previous call.
        If (stdChoosen = 1) Then ' ANSI
            Calculation_ANSI(cWormDiaQuotient, cWormTeeth, cWormGearTeeth, cUnitCorrection, cPressureAngle, cDistFromPitchPointSupport, cBearingSpan, cUltimateTensileStrength, cSpeed, cFactor_Y, cDriverFlag, cWormSurfaceStressFactor, cWormGearSurfaceStressFactor, cWormBendingStressFactor, cWormGearBendingStressFactor, cTotalRunningTime)

        ElseIf (stdChoosen = 2) Or (stdChoosen = 4) Then ' ISO/JIS
            Calculation_ISO_JIS(cWormDiaQuotient, cWormTeeth, cWormGearTeeth, cUnitCorrection, cPressureAngle, cDistFromPitchPointSupport, cBearingSpan, cUltimateTensileStrength, cSpeed, cWormSurfaceStressFactor, cWormGearSurfaceStressFactor, cWormBendingStressFactor, cWormGearBendingStressFactor, cRunningPeriod, cRunningTime, cTotalRunningTime, cMaterialCombID, cFactor_Y, cDWithFanFlag, cDOilCoolingflag, cFactor_K3, cTransmissionRatio, cCenterDistance, cDriverFlag)

        ElseIf (stdChoosen = 3) Then 'DIN
            Calculation_DIN(cWormDiaQuotient, cWormTeeth, cWormGearTeeth, cUnitCorrection, cPressureAngle, cDistFromPitchPointSupport, cBearingSpan, cUltimateTensileStrength, cSpeed, cWormSurfaceStressFactor, cWormGearSurfaceStressFactor, cWormBendingStressFactor, cWormGearBendingStressFactor, cRunningPeriod, cRunningTime, cTotalRunningTime, cMaterialCombID, cFactor_Y, cDWithFanFlag, cDOilCoolingflag, cDriverFlag, cFactor_K3, cTransmissionRatio, cCenterDistance, cFactor_Yw, cE_red, cMat_ContactStress, cMat_BendingStress)

        End If

    End Function

    ''' <summary>
    ''' Counterpart of prepWormGear_Module for a known axial module. The load block and the rating
    ''' dispatch are the same, but the module comes in through cModule and the center distance is
    ''' looked up or computed. The ISO/JIS and DIN routines receive out_CenterDistance, the value
    ''' just found.
    ''' </summary>
    Public Function prepWormGear_CenterDistance(ByVal stdChoosen As Short, ByVal cLubCoolFlag As Short, ByVal cLoadFlag As Short, ByVal cDriverFlag As Short, ByVal cDWithFanFlag As Short, ByVal cDOilCoolingflag As Short, ByVal cDesigMethodFlag As Short, ByVal cToothForm As Short, ByVal cWormDiaQuotient As Double, ByVal cTransmissionRatio As Double, ByVal cWormTeeth As Double, ByVal cWormGearTeeth As Double, ByVal cUnitCorrection As Double, ByVal cModule As Double, ByVal cPressureAngle As Double, ByVal cLeadAngleDirection As Short, ByVal cPower As Double, ByVal cSpeed As Double, ByVal cTorque As Double, ByVal cEfficiency As Double, ByVal cRunningPeriod As Short, ByVal cRunningTime As Double, ByVal cTotalRunningTime As Double, ByVal cServiceFactor As Double, ByVal cBearingSpan As Double, ByVal cDistFromPitchPointSupport As Double, ByVal cUltimateTensileStrength As Double, ByVal cWormSurfaceStressFactor As Double, ByVal cWormGearSurfaceStressFactor As Double, ByVal cWormBendingStressFactor As Double, ByVal cWormGearBendingStressFactor As Double, ByVal cMaterialCombID As String, ByVal cFactor_Y As Double, ByVal cFactor_K3 As Double, ByVal cFactor_Yw As Double, ByVal cE_red As Double, ByVal cMat_ContactStress As Double, ByVal cMat_BendingStress As Double, ByVal cChkUserInput As Boolean)

        ' These local objects shadow the module-level ones, so each call starts with an empty
        ' DataSet1 and needs no Clear.
        Dim DataAdapter1 As New SQLiteDataAdapter
        Dim DataSet1 As New DataSet
        Dim SqlCommand As New SQLiteCommand

        If (cLoadFlag = 0) Then 'Given(Speed - Torque; Power = ?)
            out_WormSpeed = cSpeed
            out_WormTorque = cTorque
            out_InputPower = 2 * PI * out_WormSpeed * out_WormTorque / (60 * 1000)
            out_DesignPower = Val(out_InputPower * cServiceFactor)
            out_WormGearSpeed = cSpeed / cTransmissionRatio
            out_WormGearTorque = cTorque * cTransmissionRatio

        ElseIf (cLoadFlag = 1) Then 'Given(Power - Speed; Torque = ?)
            out_InputPower = cPower
            out_WormSpeed = cSpeed
            out_WormTorque = out_InputPower * (60 * 1000) / (2 * PI * cSpeed)
            out_DesignPower = Val(out_InputPower * cServiceFactor)
            out_WormGearSpeed = cSpeed / cTransmissionRatio
            out_WormGearTorque = out_WormTorque * cTransmissionRatio

        ElseIf (cLoadFlag = 2) Then 'Given(Power - Torque; Speed=?)
            out_InputPower = cPower
            out_WormTorque = cTorque
            out_WormSpeed = out_InputPower * (60 * 1000) / (2 * PI * out_WormTorque)
            out_DesignPower = Val(cPower * cServiceFactor)
            out_WormGearSpeed = out_WormSpeed / cTransmissionRatio
            out_WormGearTorque = cTorque * cTransmissionRatio

        End If

        out_WormDiaQuotient = cWormDiaQuotient
        ' Taken straight from the input. Every geometry value in the rating routines is built from
        ' out_AxialModule.
        out_AxialModule = cModule
        out_ActTransmissionRatio = cTransmissionRatio

        If (cChkUserInput = False) Then

            Dim str1 As String
            Dim str2 As String

            str1 = regionalObj.Convert_LocalisedDecimalNumToDecimalNum(out_WormDiaQuotient)
            str2 = regionalObj.Convert_LocalisedDecimalNumToDecimalNum(out_ActTransmissionRatio)


            If (cDesigMethodFlag = 0) Then
                Tempstr1 = "select CD from WormGear_DiametralQuotient where q=@q and i=@i and m=@m"
            ElseIf (cDesigMethodFlag = 1) Then
                Tempstr1 = "select CD from WormGear_TransmissionRatio where q=@q and i=@i and m=@m"
            End If

            SqlCommand.Connection = WormGearInterpolation.rado
            SqlCommand.CommandText = Tempstr1
            SqlCommand.Parameters.Clear()
            SqlCommand.Parameters.AddWithValue("@q", str1)
            SqlCommand.Parameters.AddWithValue("@i", str2)
            SqlCommand.Parameters.AddWithValue("@m", regionalObj.Convert_LocalisedDecimalNumToDecimalNum(out_AxialModule))
            DataAdapter1.SelectCommand = SqlCommand

            ' Same exact-match rules as the module lookup: several rows leave the last CD, and
            ' none leaves out_CenterDistance at its previous value.
            DataAdapter1.Fill(DataSet1)

            For i4 = 0 To (DataSet1.Tables(0).Rows.Count - 1)
                out_CenterDistance = DataSet1.Tables(0).Rows(i4).Item(0)
            Next

        ElseIf (cChkUserInput = True) Then

            ' Inverse of the module formula: a = m·(q + z2 + 2x) / 2. So m = 4, q = 10, z2 = 40
            ' and x = 0 give 4 × 50 / 2 = 100.
            out_CenterDistance = ((out_AxialModule * (cWormDiaQuotient + (cWormGearTeeth) + (2 * cUnitCorrection))) / 2)

        End If

        If (stdChoosen = 1) Then ' ANSI
            Calculation_ANSI(cWormDiaQuotient, cWormTeeth, cWormGearTeeth, cUnitCorrection, cPressureAngle, cDistFromPitchPointSupport, cBearingSpan, cUltimateTensileStrength, cSpeed, cFactor_Y, cDriverFlag, cWormSurfaceStressFactor, cWormGearSurfaceStressFactor, cWormBendingStressFactor, cWormGearBendingStressFactor, cTotalRunningTime)

        ElseIf (stdChoosen = 2) Or (stdChoosen = 4) Then ' ISO/JIS
            Calculation_ISO_JIS(cWormDiaQuotient, cWormTeeth, cWormGearTeeth, cUnitCorrection, cPressureAngle, cDistFromPitchPointSupport, cBearingSpan, cUltimateTensileStrength, cSpeed, cWormSurfaceStressFactor, cWormGearSurfaceStressFactor, cWormBendingStressFactor, cWormGearBendingStressFactor, cRunningPeriod, cRunningTime, cTotalRunningTime, cMaterialCombID, cFactor_Y, cDWithFanFlag, cDOilCoolingflag, cFactor_K3, cTransmissionRatio, out_CenterDistance, cDriverFlag)

        ElseIf (stdChoosen = 3) Then 'DIN
            Calculation_DIN(cWormDiaQuotient, cWormTeeth, cWormGearTeeth, cUnitCorrection, cPressureAngle, cDistFromPitchPointSupport, cBearingSpan, cUltimateTensileStrength, cSpeed, cWormSurfaceStressFactor, cWormGearSurfaceStressFactor, cWormBendingStressFactor, cWormGearBendingStressFactor, cRunningPeriod, cRunningTime, cTotalRunningTime, cMaterialCombID, cFactor_Y, cDWithFanFlag, cDOilCoolingflag, cDriverFlag, cFactor_K3, cTransmissionRatio, out_CenterDistance, cFactor_Yw, cE_red, cMat_ContactStress, cMat_BendingStress)

        End If

    End Function

    ''' <summary>
    ''' Rating for stdChoosen 1. It derives worm and gear geometry from out_AxialModule and
    ''' out_CenterDistance, then runs Power_Rating once the geometry it reads is in place. After
    ''' that it computes friction, forces, bearing reactions, worm bending stress and deflection
    ''' against fixed limits, tooth data, and the efficiency for the selected driver. Codes 1 and 2,
    ''' and code 3 through Power_Rating, can be appended.
    ''' </summary>
    Public Function Calculation_ANSI(ByVal sWormDiaQuotient As Double, ByVal sWormTeeth As Double, ByVal sWormGearTeeth As Double, ByVal sUnitCorrection As Double, ByVal sPressureAngle As Double, ByVal sDistFromPitchPointSupport As Double, ByVal sBearingSpan As Double, ByVal sUltimateTensileStrength As Double, ByVal sSpeed As Double, ByVal sFactor_Y As Double, ByVal sDriverFlag As Short, ByVal sWormSurfaceStressFactor As Double, ByVal sWormGearSurfaceStressFactor As Double, ByVal sWormBendingStressFactor As Double, ByVal sWormGearBendingStressFactor As Double, ByVal sTotalRunningTime As Double)

        ' Geometric Calculation and Parameters_________________________________________
        out_WormPitchDiameter = out_AxialModule * (sWormDiaQuotient)
        ' The gear pitch diameter is what remains of twice the center distance after the worm
        ' pitch diameter, so d2 = m·(z2 + 2x). With m = 4, q = 10 and a = 100: d1 = 40 and d2 =
        ' 200 − 40 = 160.
        out_WormGearPitchDiameter = (2 * out_CenterDistance) - out_WormPitchDiameter
        ' Axial pitch is taken from the gear circle, px = π·d2 / z2. For d2 = 160 and z2 = 40, px
        ' ≈ 12.566 (π × 4).
        out_WormAxialPitch = (PI * out_WormGearPitchDiameter) / sWormGearTeeth
        out_LeadOfWorm = sWormTeeth * out_WormAxialPitch
        ' Lead angle γ = atan(lead / (π·d1)), converted to degrees. For two starts, lead = 2 ×
        ' 12.566 = 25.13 and π·d1 = 125.66, so tan γ = 0.2 and γ ≈ 11.31°. Every later cos or tan
        ' of the lead angle converts back to radians.
        out_LeadAngleOfWorm = Math.Atan(out_LeadOfWorm / (PI * out_WormPitchDiameter))
        out_LeadAngleOfWorm = (out_LeadAngleOfWorm * 180) / PI
        ' Uses one axial pitch instead of the lead, so it equals the worm lead angle only for a
        ' single-start worm. With the numbers above, tan = 0.1 and the angle ≈ 5.71°.
        out_LeadAngleOfWormGear = Math.Atan(out_WormAxialPitch / (PI * out_WormPitchDiameter))
        out_LeadAngleOfWormGear = (out_LeadAngleOfWormGear * 180) / PI
        ' Normal module m·cos γ: 4 × cos 11.31° ≈ 3.92.
        out_NormalModule = out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))

        ' The worm addendum px / π equals the module when d2 = m·z2 (4 in the example). The gear
        ' addendum adds m·x for the unit correction, so x = 0.5 adds 2.
        out_WormAddendum = out_WormAxialPitch / PI
        out_WormGearAddendum = (out_WormAxialPitch / PI) + (out_AxialModule * (sUnitCorrection))

        ' The 4.06 threshold on axial pitch decides whether the dedendum and thread depth get an
        ' extra 0.05; at or below it they do. With px = 12.566 the first branch applies: dedendum
        ' = 1.157 × 4 = 4.628 and depth = 2.157 × 4 = 8.628.
        If (out_WormAxialPitch > 4.06) Then
            Cal_WormDedendum = (1.157 * out_WormAxialPitch) / PI
        Else
            Cal_WormDedendum = (1.157 * out_WormAxialPitch) / PI + 0.05
        End If

        If (out_WormAxialPitch > 4.06) Then
            Out_DepthOfWormThread = (2.157 * out_WormAxialPitch) / PI
        Else
            Out_DepthOfWormThread = (2.157 * out_WormAxialPitch) / PI + 0.05
        End If

        out_WormDedendum = Cal_WormDedendum
        ' Gear dedendum is whatever thread depth remains after the gear addendum: 8.628 − 4 =
        ' 4.628 for x = 0. A large positive correction can make it negative, which puts the gear
        ' root diameter above the pitch diameter.
        Cal_WormGearDedendum = (Out_DepthOfWormThread - out_WormGearAddendum)
        out_WormOutsideDiameter = out_WormPitchDiameter + (2 * out_WormAddendum)
        ' Example diameters: worm outside 40 + 8 = 48, worm root 40 − 9.256 = 30.744, gear throat
        ' 160 + 8 = 168, and gear root 160 − 9.256 = 150.744. The worm root diameter drives the
        ' bending stress and deflection below.
        out_WormRootDiameter = (out_WormPitchDiameter) - (2 * Cal_WormDedendum)
        out_WormGearThroatDiameter = out_WormGearPitchDiameter + (2 * out_WormGearAddendum)
        out_WormGearRootDiameter = (out_WormGearPitchDiameter) - (2 * Cal_WormGearDedendum)
        ' The gear outside diameter adds one more addendum to the throat diameter: 168 + 4 = 172.
        out_WormGearOutsideDiameter = out_WormGearThroatDiameter + out_WormGearAddendum
        ' Running clearance is dedendum minus addendum, 4.628 − 4 = 0.628. At small pitches it
        ' includes the extra 0.05 from the dedendum.
        Out_RunningClearance = (Cal_WormDedendum - (out_WormAddendum))
        ' Worm length is the chord of the throat circle at the depth of the worm tip: 2·√((da2/2)²
        ' − (d2/2 − ha1)²). In the example this is 2·√(84² − 76²) = 2·√1280 ≈ 71.55. A negative
        ' argument to the root gives NaN; GetOutputsAll then reports 0 and sets the geometry flag.
        out_Wormlength = 2 * (Math.Pow((Math.Pow((out_WormGearThroatDiameter / 2), 2) - (Math.Pow(((out_WormGearPitchDiameter / 2) - out_WormAddendum), 2))), 0.5))
        ' Above the pitch threshold the face width is two thirds of the worm pitch diameter (26.67
        ' for d1 = 40); otherwise it comes from a chord over the worm outside diameter plus
        ' clearance. Power_Rating divides this width by that diameter plus twice the clearance
        ' before taking Asin, so it must be set before that call.
        If (out_WormAxialPitch > 4.06) Then
            out_WormGearWidth = (2 / 3) * (out_WormPitchDiameter)
        Else
            out_WormGearWidth = 1.125 * (Math.Pow((Math.Pow(((out_WormOutsideDiameter) + (2 * (Out_RunningClearance))), 2) - (Math.Pow(((out_WormOutsideDiameter) - (4 * (out_WormGearAddendum))), 2))), 0.5))
        End If

        ' Sliding velocity here is the worm pitch-line speed, π·d1·n / 60000, so 40 mm at 1450
        ' rev/min gives about 3.04 m/s. Dividing by cos γ (0.981) gives a rubbing speed of about
        ' 3.10 m/s.
        out_SlidingVelocity = (PI * out_WormPitchDiameter * sSpeed) / (60 * 1000)
        out_RubbingSpeed = (out_SlidingVelocity) * (1 / (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))

        ' Placed after the geometry because Power_Rating reads the outside diameter, running
        ' clearance, face width and lead angle from the fields set above.
        Call Power_Rating(sWormDiaQuotient, sWormTeeth, sSpeed, sWormSurfaceStressFactor, sWormGearSurfaceStressFactor, sWormBendingStressFactor, sWormGearBendingStressFactor, sTotalRunningTime)

        ' Friction coefficient = 0.051·Y / √(0.4 + rubbing speed). With a rubbing speed of 3.10
        ' the divisor is √3.50 ≈ 1.87, so μ ≈ 0.0273·Y.
        out_CoefficientOfFriction = ((0.051 * sFactor_Y) / (Math.Pow((0.4 + out_RubbingSpeed), 0.5)))
        ' Gear tangential force from gear torque is 2000·T2 / d2, so 2000 N·m on a 160 mm circle
        ' gives 25,000.
        out_WormGearTangetialForce = (2 * 1000 * (out_WormGearTorque)) / out_WormGearPitchDiameter
        ' Normal force divides by cos αn·cos γ − μ·sin γ. For 20°, 11.31° and μ = 0.05 the divisor
        ' is 0.9397 × 0.9806 − 0.05 × 0.1961 ≈ 0.912, giving about 27,420 from 25,000.
        out_NormalForce = out_WormGearTangetialForce / (((Math.Cos(((sPressureAngle * PI) / 180))) * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))) - (out_CoefficientOfFriction * Math.Sin(((out_LeadAngleOfWorm * PI) / 180)))))
        out_RadialForce = out_NormalForce * Math.Sin(((sPressureAngle * PI) / 180))
        ' Separating force is Ft·tan αn / cos γ. The thrust force on the next line puts the worm
        ' torque on the worm pitch circle: 2000 × 100 / 40 = 5000 for the example.
        out_WormGearSeparatingForce = ((out_WormGearTangetialForce * (Math.Tan(((sPressureAngle * PI) / 180)))) / Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
        out_WormGearThrustForce = (2 * 1000 * (out_WormTorque)) / out_WormPitchDiameter

        ' Reaction A: the separating and thrust forces are scaled by distance / span, and the
        ' tangential force acting at radius d1/2 adds a couple term Ft·d1 / (2·span). The result
        ' is √((V1 + V2)² + V3²). A zero span divides by zero, and the resulting NaN or infinity
        ' carries into every stress and deflection after it.
        Temp_V1 = (out_WormGearSeparatingForce * sDistFromPitchPointSupport) / sBearingSpan
        Temp_V2 = (out_WormGearTangetialForce * out_WormPitchDiameter) / (2 * sBearingSpan)
        Temp_V3 = (out_WormGearThrustForce * sDistFromPitchPointSupport) / sBearingSpan
        Cal_BearingReationA = ((Temp_V1 + Temp_V2) ^ 2 + Temp_V3 ^ 2) ^ 0.5

        ' Reaction B uses the complementary lever arm (span − distance) and subtracts the couple
        ' term, so the two reactions differ even with the pitch point at mid-span.
        Temp_V1 = (out_WormGearSeparatingForce * (sBearingSpan - sDistFromPitchPointSupport)) / sBearingSpan
        Temp_V2 = (out_WormGearTangetialForce * out_WormPitchDiameter) / (2 * sBearingSpan)
        Temp_V3 = (out_WormGearThrustForce * (sBearingSpan - sDistFromPitchPointSupport)) / sBearingSpan
        Cal_BearingReationB = ((Temp_V1 - Temp_V2) ^ 2 + Temp_V3 ^ 2) ^ 0.5

        ' Moment A multiplies reaction A by the arm (span − distance), and moment B multiplies
        ' reaction B by the distance. The division by 1000 is undone by the 32000 factor in the
        ' stress formula below.
        Cal_MomentA = (Cal_BearingReationA * (sBearingSpan - sDistFromPitchPointSupport)) / 1000

        Cal_MomentB = (Cal_BearingReationB * sDistFromPitchPointSupport) / 1000

        ' Keeps the larger moment; the equal case gives the same value. If either moment is NaN,
        ' no branch runs and Cal_Moment keeps its earlier value.
        If (Cal_MomentA > Cal_MomentB) Then
            Cal_Moment = Cal_MomentA
        ElseIf (Cal_MomentA < Cal_MomentB) Then
            Cal_Moment = Cal_MomentB
        ElseIf (Cal_MomentA = Cal_MomentB) Then
            Cal_Moment = Cal_MomentA
        End If

        ' Bending stress on the worm root circle is 32·M / (π·dr³), with M scaled back by 1000.
        ' For M = 1 and dr = 30.744, this is 32000 / (π × 29,059) ≈ 0.35.
        out_WormBendingStress = (32000 * Cal_Moment) / (PI * Math.Pow(out_WormRootDiameter, 3))
        ' Allowable bending stress is 17% of the ultimate tensile strength, and the safety factor
        ' is allowable ÷ actual; a value below 1 adds code 1. A zero stress gives an infinite
        ' factor, which GetOutputsAll reports as 0.
        out_AllowableWormBendingStress = 0.17 * sUltimateTensileStrength
        out_FactorOfSafetyBending = out_AllowableWormBendingStress / out_WormBendingStress
        If (out_FactorOfSafetyBending < 1) Then
            FailureNumber = 1
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' Second moment of area of the root circle, π·dr⁴/64, is about 43,850 for dr = 30.744. The
        ' next line fixes the elastic modulus at 206,850.
        MomentOfInertia = (PI * Math.Pow(out_WormRootDiameter, 4)) / 64
        ModulusOFElastcity = 206850
        ' The equivalent load is the sum of both reactions, and the location factor is reaction
        ' A's share of it, between 0 and 1. When both reactions are 0, the share is 0/0 = NaN,
        ' which then carries into the deflection.
        out_EquivalentLoad = (Cal_BearingReationA) + (Cal_BearingReationB)
        out_LocationFactorEquivalentLoad = (Cal_BearingReationA) / (out_EquivalentLoad)

        ' Deflection = W·L³/(3·E·I) × (1 − k) × (2k/3 − k²/3)^(3/2), where k is the location
        ' factor. At k = 0.5 the bracket is 0.25 and its 3/2 power is 0.125, so the deflection is
        ' 0.0625 of W·L³/(3EI). At k = 0 or 1 it is 0.
        Temp_V1 = (out_EquivalentLoad * Math.Pow(sBearingSpan, 3)) / (3 * ModulusOFElastcity * MomentOfInertia)
        Temp_V2 = ((2 / 3) * out_LocationFactorEquivalentLoad) - ((1 / 3) * (Math.Pow(out_LocationFactorEquivalentLoad, 2)))
        out_WormDeflection = Temp_V1 * (1 - out_LocationFactorEquivalentLoad) * (Math.Pow(Temp_V2, (3 / 2)))

        ' Allowable deflection grows with the square root of the axial pitch: 0.025 × √12.566 ≈
        ' 0.0886. A factor below 1 adds code 2.
        out_AllowableWormDeflection = (0.025 * (Math.Pow(out_WormAxialPitch, 0.5)))
        out_FactorOfSafetyDeflection = out_AllowableWormDeflection / out_WormDeflection
        If (out_FactorOfSafetyDeflection < 1) Then
            FailureNumber = 2
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' Tip relief radius, root relief radius and axial tooth thickness are fixed multiples of
        ' the module (0.4, 0.8 and 6.28 for m = 4). Normal thickness scales by cos γ, to about
        ' 6.16.
        out_TipReliefRadius = 0.1 * out_AxialModule
        out_RootReliefRadius = 0.2 * out_AxialModule
        out_AxialTooththickness = 1.57 * out_AxialModule
        out_NormalToothThickness = out_AxialTooththickness * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))

        ' 0 means the worm drives and 1 means the gear drives. Each case writes its own efficiency
        ' field, and the other field keeps its earlier value.
        If (sDriverFlag = 0) Then
            ' Worm driving efficiency is (cos αn − μ·tan γ) / (cos αn + μ / tan γ). With 20°, tan
            ' γ = 0.2 and μ = 0.05, this is 0.9297 / 1.1897 ≈ 0.78. The gear-driving branch swaps
            ' where tan γ and 1/tan γ appear, and its numerator goes negative once μ exceeds cos
            ' αn·tan γ.
            Temp_V1 = (Math.Cos(((sPressureAngle * PI) / 180))) - (out_CoefficientOfFriction * (Math.Tan(((out_LeadAngleOfWorm * PI) / 180))))
            Temp_V2 = (Math.Cos(((sPressureAngle * PI) / 180))) + ((out_CoefficientOfFriction) / (Math.Tan(((out_LeadAngleOfWorm * PI) / 180))))
            out_EfficiencyWormDriving = Temp_V1 / Temp_V2
        ElseIf (sDriverFlag = 1) Then
            Temp_V1 = (Math.Cos(((sPressureAngle * PI) / 180))) - ((out_CoefficientOfFriction) / (Math.Tan(((out_LeadAngleOfWorm * PI) / 180))))
            Temp_V2 = (Math.Cos(((sPressureAngle * PI) / 180))) + (out_CoefficientOfFriction * (Math.Tan(((out_LeadAngleOfWorm * PI) / 180))))
            out_EfficiencywormGearDriving = Temp_V1 / Temp_V2
        End If

    End Function

    ''' <summary>
    ''' Rating for stdChoosen 2 and 4. The geometry uses module-based proportions that change at a
    ''' 15° lead angle, followed by friction, forces, both efficiencies and Power_Rating. It then
    ''' runs a thermal check from table factors (code 4), a worm bending check on an arc width (code
    ''' 1), a contact check with a looked-up factor (code 5), and the bearing-reaction deflection
    ''' check also used by the ANSI routine (code 2).
    ''' </summary>
    Public Function Calculation_ISO_JIS(ByVal sWormDiaQuotient As Double, ByVal sWormTeeth As Double, ByVal sWormGearTeeth As Double, ByVal sUnitCorrection As Double, ByVal sPressureAngle As Double, ByVal sDistFromPitchPointSupport As Double, ByVal sBearingSpan As Double, ByVal sUltimateTensileStrength As Double, ByVal sSpeed As Double, ByVal sWormSurfaceStressFactor As Double, ByVal sWormGearSurfaceStressFactor As Double, ByVal sWormBendingStressFactor As Double, ByVal sWormGearBendingStressFactor As Double, ByVal sRunningPeriod As Double, ByVal sRunningTime As Double, ByVal sTotalRunningTime As Double, ByVal sMaterialCombID As String, ByVal sFactor_Y As Double, ByVal sDWithFanFlag As Short, ByVal sDOilCoolingflag As Short, ByVal sFactor_K3 As Double, ByVal sTransmissionRatio As Double, ByVal sCenterDistance As Double, ByVal sDriverFlag As Short)

        ' Geometric Calculation and Parameters_________________________________________
        out_WormPitchDiameter = out_AxialModule * sWormDiaQuotient
        out_WormGearPitchDiameter = (2 * out_CenterDistance) - out_WormPitchDiameter
        out_WormAxialPitch = (PI * out_WormGearPitchDiameter) / sWormGearTeeth
        out_LeadOfWorm = sWormTeeth * out_WormAxialPitch
        out_LeadAngleOfWorm = Math.Atan(out_LeadOfWorm / (PI * out_WormPitchDiameter))
        out_LeadAngleOfWorm = (out_LeadAngleOfWorm * 180) / PI
        out_NormalModule = out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
        out_LeadAngleOfWormGear = Math.Atan(out_WormAxialPitch / (PI * out_WormPitchDiameter))
        out_LeadAngleOfWormGear = (out_LeadAngleOfWormGear * 180) / PI

        ' Up to a 15° lead angle the worm addendum is one module and the thread depth is 2.2
        ' modules; above 15° both are scaled by cos γ. With m = 4 and γ = 11.31°: addendum 4,
        ' depth 8.8, dedendum 4.8. The addendum jumps at 15°, from 4 to about 3.86 for m = 4.
        If (out_LeadAngleOfWorm <= 15) Then
            out_WormAddendum = out_AxialModule
            Out_DepthOfWormThread = 2.2 * out_AxialModule
            Cal_WormDedendum = (Out_DepthOfWormThread) - (out_WormAddendum)
        ElseIf (out_LeadAngleOfWorm > 15) Then
            out_WormAddendum = out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
            Out_DepthOfWormThread = 2.2 * (out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))
            Cal_WormDedendum = (Out_DepthOfWormThread) - (out_WormAddendum)
        End If

        out_WormDedendum = Cal_WormDedendum
        ' Gear addendum is m·(1 + x) whatever the lead angle, and gear dedendum is the worm thread
        ' depth minus that: 8.8 − 4 = 4.8 for x = 0.
        out_WormGearAddendum = (out_AxialModule) + (out_AxialModule * (sUnitCorrection))
        Cal_WormGearDedendum = (Out_DepthOfWormThread - out_WormGearAddendum)
        out_WormOutsideDiameter = out_WormPitchDiameter + (2 * out_WormAddendum)
        out_WormRootDiameter = (out_WormPitchDiameter) - (2 * Cal_WormDedendum)
        out_WormGearThroatDiameter = out_WormGearPitchDiameter + (2 * out_WormGearAddendum)
        out_WormGearRootDiameter = (out_WormGearPitchDiameter) - (2 * Cal_WormGearDedendum)
        out_WormGearOutsideDiameter = out_WormGearThroatDiameter + out_WormGearAddendum
        ' Running clearance here is 0.2·m·cos γ (0.784 in the example), instead of dedendum minus
        ' addendum as in the ANSI routine.
        Out_RunningClearance = 0.2 * (out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))
        out_Wormlength = 2 * (Math.Pow((Math.Pow((out_WormGearThroatDiameter / 2), 2) - (Math.Pow((out_WormGearPitchDiameter / 2) - (out_WormAddendum), 2))), 0.5))
        ' Face width is 2·m·√(q + 1), so 8 × √11 ≈ 26.53 for m = 4 and q = 10. It reads
        ' out_WormDiaQuotient, which the prep routine set to the same value as sWormDiaQuotient.
        out_WormGearWidth = 2 * (out_AxialModule) * Math.Pow((out_WormDiaQuotient + 1), 0.5)
        out_SlidingVelocity = (PI * out_WormPitchDiameter * sSpeed) / (60 * 1000)
        out_RubbingSpeed = (out_SlidingVelocity) * (1 / (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))
        ' Same friction law as the ANSI routine. It comes before the forces because the normal
        ' force divides by a term containing μ.
        out_CoefficientOfFriction = ((0.051 * sFactor_Y) / (Math.Pow((0.4 + out_RubbingSpeed), 0.5)))
        out_WormGearTangetialForce = (2 * 1000 * (out_WormGearTorque)) / out_WormGearPitchDiameter
        out_NormalForce = out_WormGearTangetialForce / (((Math.Cos(((sPressureAngle * PI) / 180))) * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))) - (out_CoefficientOfFriction * Math.Sin(((out_LeadAngleOfWorm * PI) / 180)))))
        out_RadialForce = out_NormalForce * Math.Sin(((sPressureAngle * PI) / 180))
        out_WormGearSeparatingForce = ((out_WormGearTangetialForce * (Math.Tan(((sPressureAngle * PI) / 180)))) / Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
        out_WormGearThrustForce = (2 * 1000 * (out_WormTorque)) / out_WormPitchDiameter
        out_TipReliefRadius = 0.1 * out_AxialModule
        out_RootReliefRadius = 0.2 * out_AxialModule
        out_AxialTooththickness = 1.57 * out_AxialModule
        out_NormalToothThickness = out_AxialTooththickness * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
        ' Worm driving efficiency is tan γ / tan(γ + ρ) and gear driving efficiency is tan(γ − ρ)
        ' / tan γ, with ρ = atan μ. For γ = 11.31° and μ = 0.05, ρ ≈ 2.86°, giving 0.2 / 0.2525 ≈
        ' 0.79 and 0.1486 / 0.2 ≈ 0.74. Both are set whatever sDriverFlag is. Once ρ exceeds γ,
        ' the gear-driving value turns negative.
        out_EfficiencyWormDriving = (Math.Tan(((out_LeadAngleOfWorm * PI) / 180))) / Math.Tan(((out_LeadAngleOfWorm + ((Math.Atan(out_CoefficientOfFriction)) * 180) / PI) * PI) / 180)
        out_EfficiencywormGearDriving = Math.Tan(((((out_LeadAngleOfWorm) - (((Math.Atan(out_CoefficientOfFriction)) * 180) / PI)) * PI) / 180)) / (Math.Tan(((out_LeadAngleOfWorm * PI) / 180)))

        ' Runs after the geometry and forces. It rewrites the pitch diameters, sliding velocity
        ' and rubbing speed with the same values and may append code 3.
        Power_Rating(sWormDiaQuotient, sWormTeeth, sSpeed, sWormSurfaceStressFactor, sWormGearSurfaceStressFactor, sWormBendingStressFactor, sWormGearBendingStressFactor, sTotalRunningTime)

        ' Fan factor Kf = c·(n/1000)^(2/3), with c = 1.4 without a fan and 3.1 with one. At 1450
        ' rev/min, (1.45)^(2/3) ≈ 1.28, so Kf ≈ 1.79 or 3.97. Other flag values leave Kf from the
        ' previous call.
        If (sDWithFanFlag = 0) Then
            out_FanFactorKf = 1.4 * Math.Pow(((out_WormSpeed / 1000) ^ 2), (1 / 3))
        ElseIf (sDWithFanFlag = 1) Then
            out_FanFactorKf = 3.1 * Math.Pow(((out_WormSpeed / 1000) ^ 2), (1 / 3))
        End If

        ' Duty factor in percent. Running period 0 scales the running time by 100/60 (30 gives
        ' 50), and period 1 gives 100. A running time of 0 makes 100 / Df infinite in the next
        ' line.
        If (sRunningPeriod = 0) Then
            out_DutyFactorDf = sRunningTime * (100 / 60)
        ElseIf (sRunningPeriod = 1) Then
            out_DutyFactorDf = 100
        End If

        ' K1 = (1 + Kf/(1 + Kf))·(100/Df + Kf). With Kf = 1.794 and Df = 100, this is (1 + 0.642)
        ' × (1 + 1.794) ≈ 4.59.
        out_FactorK1 = (1 + (out_FanFactorKf / (1 + out_FanFactorKf))) * ((100 / out_DutyFactorDf) + (out_FanFactorKf))

        Dim Fetch_1 As Double
        Dim Fetch_2 As Double
        Dim Fetch_3 As Double
        Dim Fetch_4 As Double
        Dim Fetch_Value As Double
        Dim Fetch_5 As Double

        ' FetchRecords fills the Fetch_ variables by reference. When Fetch_Value comes back as 1,
        ' GetInterpolForMiddleY1 runs on Fetch_1 to Fetch_5 and its result replaces Fetch_Value.
        ' Any other value, -1 included, is kept as it is. Every table read below and in
        ' Power_Rating follows this pattern.
        WormGearInterpolation.FetchRecords("WormGear_Factorf", "Factor_f", "R_Speed", out_RubbingSpeed, False, Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_Value, Fetch_5)
        Dim out_IsOptimistic = Fetch_Value
        If out_IsOptimistic <> -1 Then
            If out_IsOptimistic = 1 Then
                Fetch_Value = WormGearInterpolation.GetInterpolForMiddleY1(Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_5)
            End If
        End If

        ' K2 comes from WormGear_FactorK2, keyed by transmission ratio, with the same
        ' interpolation rule.
        WormGearInterpolation.FetchRecords("WormGear_FactorK2", "Factor_K2", "T_Ratio", sTransmissionRatio, False, Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_Value, Fetch_5)
        Dim out_IsOptimista = Fetch_Value
        If out_IsOptimista <> -1 Then
            If out_IsOptimista = 1 Then
                Fetch_Value = WormGearInterpolation.GetInterpolForMiddleY1(Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_5)
            End If
        End If
        out_FactorK2 = Fetch_Value

        ' S = (a/10)²·K1·K2·K3 / (136·P) and amin = 10·√(136·P / (K1·K2·K3)) are linked by S = (a
        ' / amin)², so for positive factors code 4 is added exactly when a is below amin. For
        ' example, with P = 18.98 and K1·K2·K3 = 5, amin = 10 × √516.3 ≈ 227, and a = 100 gives S
        ' ≈ 0.19.
        out_TemperatureSafetyFactor = (Math.Pow(((sCenterDistance / 10)), 2) * out_FactorK1 * out_FactorK2 * sFactor_K3) / (136 * out_DesignPower)
        out_MinCenterDistance = (10) * (Math.Pow(((136 * out_DesignPower) / (out_FactorK1 * out_FactorK2 * sFactor_K3)), 0.5))

        If out_TemperatureSafetyFactor < 1 Then
            FailureNumber = 4
            FailureString = FailureString & FailureNumber & "##"
        End If

        Dim b As Double

        ' Arc length on a circle of radius da1/2 + clearance, spanned by the pressure angle in
        ' radians: (24 + 0.784) × 0.349 ≈ 8.65 for 20°.
        b = ((out_WormOutsideDiameter / 2 + Out_RunningClearance) * PI) * (sPressureAngle / 180)

        ' Worm bending stress is Ft / (π·mn·b): 25,000 / (π × 3.922 × 8.65) ≈ 235. The allowable
        ' value and the safety factor use the gear bending stress factor input; a ratio below 1
        ' adds code 1.
        out_WormBendingStress = out_WormGearTangetialForce / (PI * out_NormalModule * b)
        out_FactorOfSafetyBending = (out_WormGearBendingStressFactor / out_WormBendingStress)
        out_AllowableWormBendingStress = out_WormGearBendingStressFactor

        If (out_FactorOfSafetyBending < 1) Then
            FailureNumber = 1
            FailureString = FailureString & FailureNumber & "##"
        End If

        Dim Tan_Lead As Double

        Tan_Lead = Math.Tan(out_LeadAngleOfWorm * PI / 180)

        ' Kc comes from WormGear_FactorKc, keyed by tan γ (0.2 in the example), with the same
        ' interpolation rule.
        WormGearInterpolation.FetchRecords("WormGear_FactorKc", "Factor_Kc", "Tan_Lead", Tan_Lead, False, Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_Value, Fetch_5)
        Dim out_IsOptimistc = Fetch_Value
        If out_IsOptimistc <> -1 Then
            If out_IsOptimistc = 1 Then
                Fetch_Value = WormGearInterpolation.GetInterpolForMiddleY1(Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_5)
            End If
        End If
        Dim kc As Double

        kc = Fetch_Value

        ' Contact stress is Ft / (d1·d2·Kc); with 25,000, 40 and 160 this is 3.906 / Kc. The
        ' allowable value is the gear surface stress factor input, and a ratio below 1 adds code
        ' 5.
        out_WormGearContactStress = out_WormGearTangetialForce / (out_WormPitchDiameter * out_WormGearPitchDiameter * kc)
        out_AllowableWormGearContactStress = out_WormGearSurfaceStressFactor
        out_FactorOfSafetyPitting = out_AllowableWormGearContactStress / out_WormGearContactStress
        If out_FactorOfSafetyPitting < 1 Then
            FailureNumber = 5
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' Bearing reactions, governing moment, root-circle stiffness and the deflection limit
        ' repeat the ANSI formulas, using this routine's root diameter (40 − 9.6 = 30.4 in the
        ' example).
        Temp_V1 = (out_WormGearSeparatingForce * sDistFromPitchPointSupport) / sBearingSpan
        Temp_V2 = (out_WormGearTangetialForce * out_WormPitchDiameter) / (2 * sBearingSpan)
        Temp_V3 = (out_WormGearThrustForce * sDistFromPitchPointSupport) / sBearingSpan
        Cal_BearingReationA = ((Temp_V1 + Temp_V2) ^ 2 + (Temp_V3 ^ 2)) ^ 0.5


        Temp_V1 = (out_WormGearSeparatingForce * (sBearingSpan - sDistFromPitchPointSupport)) / sBearingSpan
        Temp_V2 = (out_WormGearTangetialForce * out_WormPitchDiameter) / (2 * sBearingSpan)
        Temp_V3 = (out_WormGearThrustForce * (sBearingSpan - sDistFromPitchPointSupport)) / sBearingSpan
        Cal_BearingReationB = ((Temp_V1 - Temp_V2) ^ 2 + (Temp_V3 ^ 2)) ^ 0.5

        Cal_MomentA = (Cal_BearingReationA * (sBearingSpan - sDistFromPitchPointSupport)) / 1000
        Cal_MomentB = (Cal_BearingReationB * sDistFromPitchPointSupport) / 1000

        If Cal_MomentA > Cal_MomentB Then
            Cal_Moment = Cal_MomentA
        ElseIf Cal_MomentA < Cal_MomentB Then
            Cal_Moment = Cal_MomentB
        ElseIf (Cal_MomentA = Cal_MomentB) Then
            Cal_Moment = Cal_MomentA
        End If

        MomentOfInertia = (PI * Math.Pow(out_WormRootDiameter, 4)) / 64

        ModulusOFElastcity = 206850
        out_EquivalentLoad = (Cal_BearingReationA) + (Cal_BearingReationB)
        out_LocationFactorEquivalentLoad = (Cal_BearingReationA) / (out_EquivalentLoad)

        Temp_V1 = (out_EquivalentLoad * Math.Pow(sBearingSpan, 3)) / (3 * ModulusOFElastcity * MomentOfInertia)
        Temp_V2 = ((2 / 3) * out_LocationFactorEquivalentLoad) - ((1 / 3) * (Math.Pow(out_LocationFactorEquivalentLoad, 2)))
        out_WormDeflection = Temp_V1 * (1 - out_LocationFactorEquivalentLoad) * (Math.Pow(Temp_V2, (3 / 2)))

        out_AllowableWormDeflection = (0.025 * (Math.Pow(out_WormAxialPitch, 0.5)))
        out_FactorOfSafetyDeflection = out_AllowableWormDeflection / out_WormDeflection

        If out_FactorOfSafetyDeflection < 1 Then
            FailureNumber = 2
            FailureString = FailureString & FailureNumber & "##"
        End If

    End Function

    ''' <summary>
    ''' Rating for stdChoosen 3. Geometry follows the ISO/JIS proportions. Friction is a base value
    ''' scaled by size, geometry and material factors, and contact stress uses a mean contact
    ''' pressure term and the reduced modulus sE_red. The routine checks pitting (code 5) and
    ''' deflection by a closed formula (code 2). A thermal and wear chain then estimates flank wear,
    ''' which thins the gear root for the bending check (code 1).
    ''' </summary>
    Public Function Calculation_DIN(ByVal sWormDiaQuotient As Double, ByVal sWormTeeth As Double, ByVal sWormGearTeeth As Double, ByVal sUnitCorrection As Double, ByVal sPressureAngle As Double, ByVal sDistFromPitchPointSupport As Double, ByVal sBearingSpan As Double, ByVal sUltimateTensileStrength As Double, ByVal sSpeed As Double, ByVal sWormSurfaceStressFactor As Double, ByVal sWormGearSurfaceStressFactor As Double, ByVal sWormBendingStressFactor As Double, ByVal sWormGearBendingStressFactor As Double, ByVal sRunningPeriod As Double, ByVal sRunningTime As Double, ByVal sTotalRunningTime As Double, ByVal sMaterialCombID As String, ByVal sFactor_Y As Double, ByVal sDWithFanFlag As Short, ByVal sDOilCoolingflag As Short, ByVal sDriverFlag As Short, ByVal sFactor_K3 As Double, ByVal sTransmissionRatio As Double, ByVal sCenterDistance As Double, ByVal sFactor_Yw As Double, ByVal sE_red As Double, ByVal sMat_ContactStress As Double, ByVal sMat_BendingStress As Double)

        ' Geometric Calculation and Parameters_________________________________________
        out_WormPitchDiameter = out_AxialModule * (sWormDiaQuotient)
        out_WormGearPitchDiameter = (2 * out_CenterDistance) - out_WormPitchDiameter
        out_WormAxialPitch = (PI * out_WormGearPitchDiameter) / sWormGearTeeth
        out_LeadOfWorm = sWormTeeth * out_WormAxialPitch
        out_LeadAngleOfWorm = Math.Atan(out_LeadOfWorm / (PI * out_WormPitchDiameter))
        out_LeadAngleOfWorm = (out_LeadAngleOfWorm * 180) / PI
        out_NormalModule = out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
        out_LeadAngleOfWormGear = Math.Atan(out_WormAxialPitch / (PI * out_WormPitchDiameter))
        out_LeadAngleOfWormGear = (out_LeadAngleOfWormGear * 180) / PI

        ' Same 15° split and proportions as the ISO/JIS routine.
        If (out_LeadAngleOfWorm <= 15) Then
            out_WormAddendum = out_AxialModule
            Out_DepthOfWormThread = 2.2 * out_AxialModule
            Cal_WormDedendum = (Out_DepthOfWormThread) - (out_WormAddendum)
        ElseIf (out_LeadAngleOfWorm > 15) Then
            out_WormAddendum = out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
            Out_DepthOfWormThread = 2.2 * (out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))
            Cal_WormDedendum = (Out_DepthOfWormThread) - (out_WormAddendum)
        End If

        out_WormDedendum = Cal_WormDedendum
        out_WormGearAddendum = (out_AxialModule) + (out_AxialModule * (sUnitCorrection))
        Cal_WormGearDedendum = (Out_DepthOfWormThread) - (out_WormGearAddendum)
        out_WormOutsideDiameter = out_WormPitchDiameter + (2 * out_WormAddendum)
        out_WormRootDiameter = (out_WormPitchDiameter) - (2 * Cal_WormDedendum)
        out_WormGearThroatDiameter = out_WormGearPitchDiameter + (2 * out_WormGearAddendum)
        out_WormGearRootDiameter = (out_WormGearPitchDiameter) - (2 * Cal_WormGearDedendum)
        out_WormGearOutsideDiameter = out_WormGearThroatDiameter + out_WormGearAddendum
        Out_RunningClearance = 0.2 * (out_AxialModule * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))
        out_Wormlength = 2 * (Math.Pow((Math.Pow((out_WormGearThroatDiameter / 2), 2) - (Math.Pow(((out_WormGearPitchDiameter / 2) - (out_WormAddendum)), 2))), 0.5))
        out_WormGearWidth = 2 * (out_AxialModule) * Math.Pow((out_WormDiaQuotient + 1), 0.5)
        out_SlidingVelocity = (PI * out_WormPitchDiameter * sSpeed) / (60 * 1000)
        out_RubbingSpeed = (out_SlidingVelocity) * (1 / (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))

        ' Called before the friction and forces; it only needs the geometry set above.
        Power_Rating(sWormDiaQuotient, sWormTeeth, sSpeed, sWormSurfaceStressFactor, sWormGearSurfaceStressFactor, sWormBendingStressFactor, sWormGearBendingStressFactor, sTotalRunningTime)

        ' Base friction 0.028 + 0.026 / (vs + 0.17)^0.76 falls as sliding velocity rises. vs =
        ' 3.04 gives 0.028 + 0.026 / 2.42 ≈ 0.0387.
        Cal_CoeFrictionOT = (0.028 + ((0.026) * (1 / (Math.Pow((out_SlidingVelocity + 0.17), (0.76))))))

        ' Size factor from the center distance: 1.24 up to 65, √(100/a) between 65 and 250, and
        ' 0.63 above 250. The middle formula meets both ends, since √(100/65) ≈ 1.240 and
        ' √(100/250) ≈ 0.632, and a = 100 gives 1. A NaN center distance matches no branch and
        ' keeps the previous value.
        If out_CenterDistance <= 65 Then
            out_BendingStressFactor = 1.24
        ElseIf (out_CenterDistance > 65) And (out_CenterDistance <= 250) Then
            out_BendingStressFactor = (Math.Pow((100 / out_CenterDistance), 0.5))
        ElseIf (out_CenterDistance > 250) Then
            out_BendingStressFactor = 0.63
        End If

        ' h* = 0.018 + q/(7.86·(q + z2)) + 1/z2 + x/110 − i/36300 + b2/(370.4·m) − √(2q −
        ' 1)/213.9. For q = 10, z2 = 40, x = 0, i = 20, b2 = 26.53 and m = 4: 0.018 + 0.0254 +
        ' 0.025 + 0 − 0.00055 + 0.0179 − 0.0204 ≈ 0.0654.
        Temp_V1 = out_WormDiaQuotient / (7.86 * (out_WormDiaQuotient + sWormGearTeeth))
        Temp_V2 = out_WormGearWidth / (370.4 * out_AxialModule)
        Temp_V3 = (Math.Pow(((2 * out_WormDiaQuotient) - 1), 0.5)) / 213.9
        Cal_HStar = 0.018 + (Temp_V1) + (1 / sWormGearTeeth) + ((sUnitCorrection) / 110) - (sTransmissionRatio / 36300) + (Temp_V2) - Temp_V3

        ' Geometry factor √(0.07 / h*) = √(0.07 / 0.0654) ≈ 1.03. The same h* is reused in the
        ' torque factor of the wear chain.
        out_GeometryFactor = Math.Pow((0.07 / Cal_HStar), 0.5)
        out_MaterialFactor = sFactor_Yw
        out_RoughnessFactor = 1

        ' Final friction is the base value times the size, geometry, material (sFactor_Yw) and
        ' roughness (fixed at 1) factors: 0.0387 × 1 × 1.03 × Yw for a = 100.
        out_CoefficientOfFriction = Cal_CoeFrictionOT * out_BendingStressFactor * out_GeometryFactor * out_MaterialFactor * out_RoughnessFactor
        out_WormGearTangetialForce = (2 * 1000 * (out_WormGearTorque)) / out_WormGearPitchDiameter
        out_NormalForce = out_WormGearTangetialForce / (((Math.Cos(((sPressureAngle * PI) / 180))) * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))) - (out_CoefficientOfFriction * Math.Sin(((out_LeadAngleOfWorm * PI) / 180)))))
        out_RadialForce = out_NormalForce * Math.Sin(((sPressureAngle * PI) / 180))
        out_WormGearSeparatingForce = ((out_WormGearTangetialForce * Math.Tan(((sPressureAngle * PI) / 180))) / (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))
        out_WormGearThrustForce = (2 * 1000 * (out_WormTorque)) / out_WormPitchDiameter
        out_TipReliefRadius = 0.1 * (out_AxialModule)
        out_RootReliefRadius = 0.2 * (out_AxialModule)
        out_AxialTooththickness = 1.57 * (out_AxialModule)
        out_NormalToothThickness = out_AxialTooththickness * (Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
        out_WormSurfaceStressFactor = sWormSurfaceStressFactor
        out_WormGearSurfaceStressFactor = sWormGearSurfaceStressFactor
        out_WormBendingStressFactor = sWormBendingStressFactor
        out_WormGearBendingStressFactor = sWormGearBendingStressFactor

        ' p*m = 1.03·(0.4 + x/i + 0.01·z2 − 0.083·b2/m + √(2q − 1)/6.9 + (q + 50·(i + 1)/i)/(15.9
        ' + 37.5·q)). With the example values the bracket is 0.4 + 0 + 0.4 − 0.551 + 0.632 + 0.160
        ' ≈ 1.041, so p*m ≈ 1.072. A ratio of 0 divides by zero here.
        Temp_V1 = 0.083 * (out_WormGearWidth / out_AxialModule)
        Temp_V2 = (Math.Pow(((2 * out_WormDiaQuotient) - 1), 0.5)) / 6.9
        Temp_V3 = (out_WormDiaQuotient + ((50 * (sTransmissionRatio + 1)) / (sTransmissionRatio))) / (15.9 + (37.5 * out_WormDiaQuotient))

        Cal_PStarM = 1.03 * (0.4 + (sUnitCorrection / sTransmissionRatio) + (0.01 * sWormGearTeeth) - (Temp_V1) + (Temp_V2) + (Temp_V3))

        ' Contact stress (4/π)·√(p*m·T2·1000·E_red / a³). With p*m = 1.072, T2 = 2000 and a = 100,
        ' this is 1.273 × √(2.144·E_red), about 1.86·√E_red.
        out_WormGearContactStress = ((4 / PI) * Math.Pow(((Cal_PStarM * out_WormGearTorque * 1000 * sE_red) / (Math.Pow(out_CenterDistance, 3))), 0.5))

        ' Life factor (25000 / Lh)^(1/6) is 1 at a total running time of 25,000 and about 1.12 at
        ' 12,500. A total running time of 0 makes it infinite.
        out_LubricantFactor = Math.Pow(25000 / sTotalRunningTime, (1 / 6))
        ' Velocity factor √(5 / (4 + vs)) is 1 at vs = 1 and about 0.84 at vs = 3.04.
        out_VelocityFactor = Math.Pow(5 / (4 + (out_SlidingVelocity)), 0.5)
        ' Size factor √(3000 / (2900 + a)) is 1 at a = 100, and the oil factor is fixed at 0.89.
        ' All four factors scale the material contact stress input to the allowable value, and a
        ' ratio below 1 adds code 5.
        out_ContactStressFactor = Math.Pow(3000 / (2900 + out_CenterDistance), 0.5)
        out_OilFactor = 0.89
        out_AllowableWormGearContactStress = sMat_ContactStress * out_LubricantFactor * out_VelocityFactor * out_ContactStressFactor * out_OilFactor
        out_FactorOfSafetyPitting = out_AllowableWormGearContactStress / out_WormGearContactStress
        If out_FactorOfSafetyPitting < 1 Then
            FailureNumber = 5
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' Deflection = 3.2e-5·l1²·l2²·Ft·√(tan²(γ + ρ) + tan²αn / cos²γ) / (d1⁴·l), where l1 is
        ' sDistFromPitchPointSupport and l2 is the rest of the span. With the pitch point at
        ' either support, l1 or l2 is zero and the deflection is 0. The safety factor is then
        ' infinite, which GetOutputsAll reports as 0.
        Temp_V1 = Math.Pow(Math.Tan(((out_LeadAngleOfWorm * PI) / 180) + Math.Atan(out_CoefficientOfFriction)), 2)
        Temp_V2 = (Math.Pow(Math.Tan(((sPressureAngle * PI) / 180)), 2)) / (Math.Pow(Math.Cos(((out_LeadAngleOfWorm * PI) / 180)), 2))
        out_WormDeflection = 0.000032 * Math.Pow(sDistFromPitchPointSupport, 2) * Math.Pow((sBearingSpan - sDistFromPitchPointSupport), 2) * out_WormGearTangetialForce * (Math.Pow((Temp_V1 + Temp_V2), 0.5)) / (Math.Pow(out_WormPitchDiameter, 4) * sBearingSpan)

        ' Allowable deflection is 1% of the axial module (0.04 for m = 4); a ratio below 1 adds
        ' code 2.
        out_AllowableWormDeflection = 0.01 * (out_AxialModule)
        out_FactorOfSafetyDeflection = out_AllowableWormDeflection / out_WormDeflection

        If (out_FactorOfSafetyDeflection < 1) Then
            FailureNumber = 2
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' Same efficiency formulas as the ISO/JIS routine, using the DIN friction coefficient. The
        ' wear chain below picks one of the two by sDriverFlag.
        out_EfficiencyWormDriving = (Math.Tan(((out_LeadAngleOfWorm * PI) / 180))) / Math.Tan(((out_LeadAngleOfWorm + ((Math.Atan(out_CoefficientOfFriction)) * 180) / PI) * PI) / 180)
        out_EfficiencywormGearDriving = Math.Tan(((((out_LeadAngleOfWorm) - (((Math.Atan(out_CoefficientOfFriction)) * 180) / PI)) * PI) / 180)) / (Math.Tan(((out_LeadAngleOfWorm * PI) / 180)))

        'Bending
        Dim L_F_P As Double
        Dim Oil_Viscosity As Double
        Dim Root_Thickness As Double
        Dim Tooth_Thickness As Double
        Dim Flank_Wear As Double
        Dim Sliding_Path As Double

        Dim c_Factor As Double
        c_Factor = 1

        ' L_F_P depends on worm speed: 1940 + 15·n from 150 rev/min upward and a constant 4190
        ' below. The two meet at 150, since 1940 + 2250 = 4190. c_Factor is fixed at 1.
        If (out_WormSpeed >= 150) Then
            L_F_P = c_Factor * (1940 + (15 * out_WormSpeed))
        ElseIf (out_WormSpeed < 150) Then
            L_F_P = c_Factor * 4190
        End If

        Dim A_gear As Double
        ' Face width times gear pitch diameter, scaled by 1e-6: 26.53 × 160 × 1e-6 ≈ 0.00424.
        A_gear = out_WormGearWidth * out_WormGearPitchDiameter * 1.0E-06

        Dim L_p As Double

        ' L_p = 0.1·(T2·n1 / i)·(1/η − 1), using the worm-driving efficiency for flag 0 and the
        ' gear-driving efficiency for flag 1. Any other flag leaves L_p at 0. For T2 = 2000, n1 =
        ' 1450, i = 20 and η = 0.79: 0.1 × 145,000 × 0.266 ≈ 3850.
        If (sDriverFlag = 0) Then
            L_p = 0.1 * (out_WormGearTorque * out_WormSpeed / sTransmissionRatio) * ((1 / out_EfficiencyWormDriving) - 1)
        ElseIf (sDriverFlag = 1) Then
            L_p = 0.1 * (out_WormGearTorque * out_WormSpeed / sTransmissionRatio) * ((1 / out_EfficiencywormGearDriving) - 1)
        End If

        Dim P_p As Double
        ' P_p = L_p / (L_F_P·A_gear). At 1450 rev/min, L_F_P = 23,690, so the example gives 3850 /
        ' (23,690 × 0.00424) ≈ 38.
        P_p = L_p / (L_F_P * A_gear)

        Dim Lub_Viscosity_In_Cst As Double
        Dim Lub_Viscosity_At_40 As Double
        Dim Temp_Factor As Double
        Dim Offset_Factor As Double
        Dim Epsilon As Double
        Dim Flash_Temp_Rise As Double

        ' Epsilon = 0.039·(n/60 + 2)^0.34·(ν/100)^−0.17·i^−0.22·(a − 48)^0.34, with ν fixed at
        ' 225. For a below 48 the last base is negative, and a fractional power of a negative
        ' number gives NaN, which carries into every value after it.
        Lub_Viscosity_In_Cst = 225
        Temp_V1 = ((out_WormSpeed / 60) + 2) ^ 0.34
        Temp_V2 = (Lub_Viscosity_In_Cst / 100) ^ -0.17
        Temp_V3 = (out_CenterDistance - 48) ^ 0.34
        Epsilon = 0.039 * Temp_V1 * Temp_V2 * Math.Pow(sTransmissionRatio, (-0.22)) * Temp_V3

        ' Offset_Factor = 0.081·(n/60 + 0.2)^0.7·(ν/100)^0.41·(a + 32)^0.63, with the same fixed ν
        ' = 225.
        Temp_V1 = ((out_WormSpeed / 60) + 0.2) ^ 0.7
        Temp_V2 = (Lub_Viscosity_In_Cst / 100) ^ 0.41
        Temp_V3 = (out_CenterDistance + 32) ^ 0.63
        Offset_Factor = 0.081 * Temp_V1 * Temp_V2 * Temp_V3

        ' Flash_Temp_Rise = 20 + ε·T2 / (a/63)³ + offset + P_p. The divisor is 1 at a = 63 and 8
        ' at a = 126.
        Flash_Temp_Rise = 20 + Epsilon * out_WormGearTorque / (out_CenterDistance / 63) ^ 3 + Offset_Factor + P_p

        Lub_Viscosity_At_40 = 600000
        Temp_Factor = 0.0007

        ' Viscosity falls linearly as Flash_Temp_Rise rises above 15: 600,000 at 15, and 600,000 /
        ' 1.035 ≈ 579,700 at 65. This replaces the fixed 225 used by the two factors above.
        Lub_Viscosity_In_Cst = Lub_Viscosity_At_40 / (1 + Temp_Factor * (Flash_Temp_Rise - 15))

        Dim Est_weight_mass As Double
        Dim Cylinder_Viscosity As Double

        ' Cylinder_Viscosity is a weighted mean of 220 and 40 with weight w = (θ − 40)/(100 − θ),
        ' where θ is Flash_Temp_Rise. θ = 40 gives 220, θ = 70 gives w = 1 and 130, and the value
        ' approaches 40 as θ nears 100. At θ of 100 or more the block is skipped and Oil_Viscosity
        ' stays 0.
        If (Flash_Temp_Rise < 100) Then

            Est_weight_mass = (Flash_Temp_Rise - 40) / (100 - Flash_Temp_Rise)
            Cylinder_Viscosity = (220 + Est_weight_mass * 40) / (Est_weight_mass + 1)

            Cylinder_Viscosity = Cylinder_Viscosity * 0.000001
            Oil_Viscosity = Lub_Viscosity_In_Cst * Cylinder_Viscosity / 1000
        End If

        Dim V_40_At_Lub_Temp As Double

        V_40_At_Lub_Temp = 0.000000017

        Dim Torque_Factor As Double

        ' Torque_Factor = 21·h*·V^0.6·ν_oil^0.7·n^0.7·a^1.39·E_red^0.03 / T2^0.13, with V fixed at
        ' 1.7e-8. A zero Oil_Viscosity makes it 0. L_h equals it because the beta factor is fixed
        ' at 1.
        Torque_Factor = 21 * Cal_HStar * V_40_At_Lub_Temp ^ 0.6 * Oil_Viscosity ^ 0.7 * out_WormSpeed ^ 0.7 * out_CenterDistance ^ 1.39 * sE_red ^ 0.03 / out_WormGearTorque ^ 0.13

        Dim Y_beta_factor As Double

        Y_beta_factor = 1.0

        Dim L_h As Double

        L_h = Torque_Factor * Y_beta_factor

        Dim Alpha_0 As Double
        ' Alpha_0 = 2.4e-11·L_h^−3.1, capped at 4e-7. When L_h is 0, 0^−3.1 is positive infinity,
        ' so the cap applies and Alpha_0 becomes 4e-7. The Y_w factor is fixed at 1, so
        ' Alpha_prime equals Alpha_0.
        Alpha_0 = 2.4E-11 * L_h ^ (-3.1)

        If (Alpha_0 <= 0.0000004) Then
            Alpha_0 = Alpha_0
        Else
            Alpha_0 = 0.0000004
        End If

        Dim Y_w_factor As Double

        Y_w_factor = 1

        Dim Alpha_prime As Double

        Alpha_prime = Alpha_0 * Y_w_factor

        Dim Wear_Factor As Double
        Dim Load_Cycles As Double

        ' Wear_Factor = 0.78 + 0.21·i + 5.6 / tan γ, which is 0.78 + 4.2 + 28 ≈ 33.0 for i = 20
        ' and tan γ = 0.2. Load_Cycles = Lh·n1·60 / i, so 25,000 × 1450 × 60 / 20 = 108,750,000.
        Wear_Factor = 0.78 + 0.21 * sTransmissionRatio + 5.6 / Math.Tan(((out_LeadAngleOfWorm * PI) / 180))
        Load_Cycles = sTotalRunningTime * out_WormSpeed * 60 / sTransmissionRatio
        ' Sliding path grows with contact stress, center distance and load cycles, and shrinks
        ' with E_red. Flank_Wear is Alpha_prime times that path, divided by cos γ.
        Sliding_Path = Wear_Factor * out_WormGearContactStress * out_CenterDistance * Load_Cycles / sE_red
        Flank_Wear = Alpha_prime * Sliding_Path / Math.Cos(((out_LeadAngleOfWorm * PI) / 180))

        ' Root thickness = 1.06·|π·m/2 − wear + (d2 − df2)·tan αn / cos γ|. With no wear and the
        ' example values, 6.283 + 9.6 × 0.3712 ≈ 9.85, times 1.06 ≈ 10.44. The Abs keeps the
        ' result positive when the wear exceeds the other terms.
        Temp_V1 = out_WormGearPitchDiameter - out_WormGearRootDiameter
        Temp_V2 = Math.Tan(((sPressureAngle * PI) / 180)) / Math.Cos(((out_LeadAngleOfWorm * PI) / 180))
        Tooth_Thickness = out_AxialModule * (PI / 2)
        Root_Thickness = 1.06 * Math.Abs(Tooth_Thickness - Flank_Wear + Temp_V1 * Temp_V2)

        ' Form factor 2.9·m / root thickness gives 11.6 / 10.44 ≈ 1.11; more flank wear thins the
        ' root and raises it. The contact ratio factor (0.5) and the life factor (1) are fixed,
        ' and the helix factor is 1 / cos γ.
        out_FormFactor = 2.9 * out_AxialModule / Root_Thickness
        out_ContactRatioFactor = 0.5
        out_HelixAngleFactor = 1 / Math.Cos(((out_LeadAngleOfWorm * PI) / 180))
        out_LifeFactor = 1
        ' Bending stress = Ft / (b2·m) × 0.5 × YF × Yγ × 1. In the example, 25,000 / (26.53 × 4) ≈
        ' 235.6, times 0.5 × 1.11 × 1.02, is about 133.
        Temp_V1 = out_WormGearTangetialForce / (out_WormGearWidth * out_AxialModule)
        out_WormBendingStress = (Temp_V1 * out_ContactRatioFactor * out_FormFactor * out_HelixAngleFactor * out_LifeFactor)

        out_AllowableWormBendingStress = out_WormGearBendingStressFactor
        ' The safety factor divides the material bending stress input by this stress; a value
        ' below 1 adds code 1.
        out_FactorOfSafetyBending = (sMat_BendingStress / out_WormBendingStress)

        If (out_FactorOfSafetyBending < 1) Then
            FailureNumber = 1
            FailureString = FailureString & FailureNumber & "##"
        End If


    End Function

    ''' <summary>
    ''' Computes wear- and strength-limited torque ratings for worm and gear. The smallest of them,
    ''' corrected for running time, becomes the power rating that is compared with the design power
    ''' (code 3). Module, center distance, lead angle, both speeds, quotient, face width, worm
    ''' outside diameter and running clearance are read from fields, so the caller must set them
    ''' first. The four stress factor inputs are copied into out_ fields that the ISO/JIS and DIN
    ''' routines read afterwards.
    ''' </summary>
    Public Function Power_Rating(ByVal pWormDiaQuotient As Double, ByVal pWormTeeth As Double, ByVal pSpeed As Double, ByVal pWormSurfaceStressFactor As Double, ByVal pWormGearSurfaceStressFactor As Double, ByVal pWormBendingStressFactor As Double, ByVal pWormGearBendingStressFactor As Double, ByVal pTotalRunningTime As Double)

        ' Recomputes d1, d2, sliding velocity and rubbing speed with the callers' formulas, so
        ' these values don't change.
        out_WormPitchDiameter = out_AxialModule * (pWormDiaQuotient)
        out_WormGearPitchDiameter = (2 * out_CenterDistance) - out_WormPitchDiameter
        out_SlidingVelocity = (PI * out_WormPitchDiameter * pSpeed) / (60 * 1000)
        out_RubbingSpeed = (out_SlidingVelocity) * (1 / (Math.Cos(((out_LeadAngleOfWorm * PI) / 180))))

        out_WormSurfaceStressFactor = pWormSurfaceStressFactor
        out_WormGearSurfaceStressFactor = pWormGearSurfaceStressFactor
        out_WormBendingStressFactor = pWormBendingStressFactor
        out_WormGearBendingStressFactor = pWormGearBendingStressFactor

        ' Wear speed factors are read from WormGear_SpeedFactorWear through
        ' GetInterPolationResult, using the rubbing speed with the worm speed and then with the
        ' gear speed.
        out_WormSpeedFactorWear = WormGearInterpolation.GetInterPolationResult(out_RubbingSpeed, out_WormSpeed, "WormGear_SpeedFactorWear", "R_Speed")
        out_WormGearSpeedFactorWear = WormGearInterpolation.GetInterPolationResult(out_RubbingSpeed, out_WormGearSpeed, "WormGear_SpeedFactorWear", "R_Speed")
        Dim out_IsOptimist As Double
        Dim Fetch_1 As Double
        Dim Fetch_2 As Double
        Dim Fetch_3 As Double
        Dim Fetch_4 As Double
        Dim Fetch_Value As Double
        Dim Fetch_5 As Double
        ' Strength speed factors come from WormGear_SpeedFactorStrength, keyed by RPM: once for
        ' the worm speed and once for the gear speed, with the usual interpolation rule.
        WormGearInterpolation.FetchRecords("WormGear_SpeedFactorStrength", "Speed_Factor", "RPM", out_WormSpeed, False, Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_Value, Fetch_5)

        out_IsOptimist = Fetch_Value
        If out_IsOptimist <> -1 Then
            If out_IsOptimist = 1 Then
                Fetch_Value = WormGearInterpolation.GetInterpolForMiddleY1(Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_5)
            End If
        End If
        Dim workBy1 As Double

        workBy1 = Fetch_Value
        out_WormSpeedFactorStrength = workBy1

        WormGearInterpolation.FetchRecords("WormGear_SpeedFactorStrength", "Speed_Factor", "RPM", out_WormGearSpeed, False, Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_Value, Fetch_5)

        out_IsOptimist = Fetch_Value
        If out_IsOptimist <> -1 Then
            If out_IsOptimist = 1 Then
                Fetch_Value = WormGearInterpolation.GetInterpolForMiddleY1(Fetch_1, Fetch_2, Fetch_3, Fetch_4, Fetch_5)
            End If
        End If
        Dim workBy As Double

        workBy = Fetch_Value
        out_WormGearSpeedFactorStrength = workBy
        ' Zone factor from WormGear_ZoneFactor, using the number of worm teeth and the diameter
        ' quotient.
        out_ZoneFactor = WormGearInterpolation.GetInterPolationResult(pWormTeeth, out_WormDiaQuotient, "WormGear_ZoneFactor", "Z1")

        ' Worm<->Worm Gear
        Cal_MinTorqueWear_1 = ((0.00191 * out_WormSpeedFactorWear * out_WormSurfaceStressFactor * out_ZoneFactor * (Math.Pow(out_WormGearPitchDiameter, 1.8))) * out_AxialModule)
        ' Wear torque limit per member is 0.00191·Cs·Sc·Z·d2^1.8·m. The worm uses its own speed
        ' and surface stress factors and the gear uses its own, but both use the gear pitch
        ' diameter, so doubling d2 raises either limit by 2^1.8 ≈ 3.48.
        Cal_MinTorqueWear_2 = ((0.00191 * out_WormGearSpeedFactorWear * out_WormGearSurfaceStressFactor * out_ZoneFactor * (Math.Pow(out_WormGearPitchDiameter, 1.8))) * out_AxialModule)

        'Worm<->Worm Gear __________________
        Dim b_1 As Double
        Dim Temp_factor As Double

        ' b_1 = D·asin(b2 / D), where D is the worm outside diameter plus twice the clearance. For
        ' D = 48 + 1.568 = 49.57 and b2 = 26.53, the ratio is 0.535 and asin ≈ 0.565, so b_1 ≈
        ' 28.0. A face width larger than D makes Asin return NaN.
        Temp_factor = (out_WormGearWidth) / (out_WormOutsideDiameter + (2 * (Out_RunningClearance)))
        b_1 = (out_WormOutsideDiameter + (2 * (Out_RunningClearance))) * (Math.Asin(Temp_factor))

        ' Worm <->Worm Gear_________________
        Cal_MinTorqueStrength_1 = (0.0018 * out_WormSpeedFactorStrength * out_WormBendingStressFactor * out_AxialModule * b_1 * out_WormGearPitchDiameter * Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))
        ' Strength torque limit per member is 0.0018·Cb·Sb·m·b_1·d2·cos γ, again using each
        ' member's own speed and bending stress factors.
        Cal_MinTorqueStrength_2 = (0.0018 * out_WormGearSpeedFactorStrength * out_WormGearBendingStressFactor * out_AxialModule * b_1 * out_WormGearPitchDiameter * Math.Cos(((out_LeadAngleOfWorm * PI) / 180)))

        'Worm<->Worm Gear____________________
        If (Cal_MinTorqueWear_1 <= Cal_MinTorqueWear_2) Then
            out_MinPermissibleTorqueWear = Cal_MinTorqueWear_1
        Else
            out_MinPermissibleTorqueWear = Cal_MinTorqueWear_2
        End If

        ' Worm<->Worm Gear____________________
        If (Cal_MinTorqueStrength_1 <= Cal_MinTorqueStrength_2) Then
            out_MinPermissibleTorqueStrength = Cal_MinTorqueStrength_1
        Else
            out_MinPermissibleTorqueStrength = Cal_MinTorqueStrength_2
        End If

        Dim Temp_Value As Double
        Dim FC_ As Double

        ' The smaller wear limit and the smaller strength limit were kept above; this keeps the
        ' smaller of those two, so the lowest of the four limits sets the rating. A comparison
        ' involving NaN is false, so the Else value is kept.
        If (out_MinPermissibleTorqueWear <= out_MinPermissibleTorqueStrength) Then
            Temp_Value = out_MinPermissibleTorqueWear
        Else
            Temp_Value = out_MinPermissibleTorqueStrength
        End If

        ' Rating = T·n2 / 9550 × 1000. With T = 1500 and n2 = 72.5, this is 11,387.
        out_PowerRatingWormGear = ((Temp_Value * out_WormGearSpeed) / 9550) * 1000
        ' Life correction (27000 / (1000 + Lh))^(1/3) is 1 at 26,000, 1.5 at 7,000 (3.375^(1/3)),
        ' and below 1 above 26,000.
        FC_ = (27000 / (1000 + (pTotalRunningTime))) ^ (1 / 3)
        out_PowerRatingWormGear = out_PowerRatingWormGear * FC_

        ' The rating is divided by 1000 before it is compared with the design power. For example,
        ' 11,387 becomes 11.39, which against 18.98 adds code 3.
        If (out_PowerRatingWormGear / 1000 < out_DesignPower) Then
            FailureNumber = 3
            FailureString = FailureString & FailureNumber & "##"
        End If

    End Function

    ''' <summary>
    ''' Builds the output structure from the fields. Each value that is infinite or NaN is written
    ''' as 0, so a division by zero anywhere in the chain shows up as 0 instead of as an error. It
    ''' then appends code 6 when the mounting hole is larger than the gear root diameter, and sets
    ''' the geometry failure flag when a listed worm or gear dimension is not positive.
    ''' </summary>
    Public Function GetOutputsAll(ByVal gWormGearMountingHoleDia As Double) As clsWormGearC.Struct_WormGearOutputs

        Dim tempgeometrics As New clsWormGearC.Struct_WormGearOutputs

        If (Double.IsInfinity(out_AxialModule) Or Double.IsNaN(out_AxialModule)) Then
            tempgeometrics.Struct_AxialModule = 0
        Else
            tempgeometrics.Struct_AxialModule = out_AxialModule
        End If

        If (Double.IsInfinity(out_NormalModule) Or Double.IsNaN(out_NormalModule)) Then
            tempgeometrics.Struct_NormalModule = 0
        Else
            tempgeometrics.Struct_NormalModule = out_NormalModule
        End If

        If (Double.IsInfinity(out_CenterDistance) Or Double.IsNaN(out_CenterDistance)) Then
            tempgeometrics.Struct_CenterDistance = 0
        Else
            tempgeometrics.Struct_CenterDistance = out_CenterDistance
        End If

        If (Double.IsInfinity(out_WormGearUnitCorrection) Or Double.IsNaN(out_WormGearUnitCorrection)) Then
            tempgeometrics.Struct_WormGearUnitCorrection = 0
        Else
            tempgeometrics.Struct_WormGearUnitCorrection = out_WormGearUnitCorrection
        End If

        If (Double.IsInfinity(out_SlidingVelocity) Or Double.IsNaN(out_SlidingVelocity)) Then
            tempgeometrics.Struct_SlidingVelocity = 0
        Else
            tempgeometrics.Struct_SlidingVelocity = out_SlidingVelocity
        End If

        If (Double.IsInfinity(out_RubbingSpeed) Or Double.IsNaN(out_RubbingSpeed)) Then
            tempgeometrics.Struct_RubbingSpeed = 0
        Else
            tempgeometrics.Struct_RubbingSpeed = out_RubbingSpeed
        End If

        If (Double.IsInfinity(out_InputPower) Or Double.IsNaN(out_InputPower)) Then
            tempgeometrics.Struct_InputPower = 0
        Else
            tempgeometrics.Struct_InputPower = out_InputPower
        End If

        If (Double.IsInfinity(out_WormTorque) Or Double.IsNaN(out_WormTorque)) Then
            tempgeometrics.Struct_WormTorque = 0
        Else
            tempgeometrics.Struct_WormTorque = out_WormTorque
        End If

        If (Double.IsInfinity(out_WormSpeed) Or Double.IsNaN(out_WormSpeed)) Then
            tempgeometrics.Struct_WormSpeed = 0
        Else
            tempgeometrics.Struct_WormSpeed = out_WormSpeed
        End If

        If (Double.IsInfinity(out_NormalForce) Or Double.IsNaN(out_NormalForce)) Then
            tempgeometrics.Struct_NormalForce = 0
        Else
            tempgeometrics.Struct_NormalForce = out_NormalForce
        End If

        If (Double.IsInfinity(out_WormGearTangetialForce) Or Double.IsNaN(out_WormGearTangetialForce)) Then
            tempgeometrics.Struct_TangetialForce = 0
        Else
            tempgeometrics.Struct_TangetialForce = out_WormGearTangetialForce
        End If

        If (Double.IsInfinity(out_WormGearThrustForce) Or Double.IsNaN(out_WormGearThrustForce)) Then
            tempgeometrics.Struct_ThrustForce = 0
        Else
            tempgeometrics.Struct_ThrustForce = out_WormGearThrustForce
        End If

        If (Double.IsInfinity(out_WormGearSeparatingForce) Or Double.IsNaN(out_WormGearSeparatingForce)) Then
            tempgeometrics.Struct_SeparatingForce = 0
        Else
            tempgeometrics.Struct_SeparatingForce = out_WormGearSeparatingForce
        End If

        If (Double.IsInfinity(out_FactorOfSafetyBending) Or Double.IsNaN(out_FactorOfSafetyBending)) Then
            tempgeometrics.Struct_FactorOfSafetyBending = 0
        Else
            tempgeometrics.Struct_FactorOfSafetyBending = out_FactorOfSafetyBending
        End If

        If (Double.IsInfinity(out_FactorOfSafetyDeflection) Or Double.IsNaN(out_FactorOfSafetyDeflection)) Then
            tempgeometrics.Struct_FactorOfSafetyDeflection = 0
        Else
            tempgeometrics.Struct_FactorOfSafetyDeflection = out_FactorOfSafetyDeflection
        End If

        If (Double.IsInfinity(out_WormPitchDiameter) Or Double.IsNaN(out_WormPitchDiameter)) Then
            tempgeometrics.Struct_WormPitchDiameter = 0
        Else
            tempgeometrics.Struct_WormPitchDiameter = out_WormPitchDiameter
        End If

        If (Double.IsInfinity(out_WormGearPitchDiameter) Or Double.IsNaN(out_WormGearPitchDiameter)) Then
            tempgeometrics.Struct_WormGearPitchDiameter = 0
        Else
            tempgeometrics.Struct_WormGearPitchDiameter = out_WormGearPitchDiameter
        End If

        If (Double.IsInfinity(out_WormOutsideDiameter) Or Double.IsNaN(out_WormOutsideDiameter)) Then
            tempgeometrics.Struct_WormOutsideDiameter = 0
        Else
            tempgeometrics.Struct_WormOutsideDiameter = out_WormOutsideDiameter
        End If

        If (Double.IsInfinity(out_WormGearOutsideDiameter) Or Double.IsNaN(out_WormGearOutsideDiameter)) Then
            tempgeometrics.Struct_WormGearOutsideDiameter = 0
        Else
            tempgeometrics.Struct_WormGearOutsideDiameter = out_WormGearOutsideDiameter
        End If

        If (Double.IsInfinity(out_WormRootDiameter) Or Double.IsNaN(out_WormRootDiameter)) Then
            tempgeometrics.Struct_WormRootDiameter = 0
        Else
            tempgeometrics.Struct_WormRootDiameter = out_WormRootDiameter
        End If

        If (Double.IsInfinity(out_WormGearRootDiameter) Or Double.IsNaN(out_WormGearRootDiameter)) Then
            tempgeometrics.Struct_WormGearRootDiameter = 0
        Else
            tempgeometrics.Struct_WormGearRootDiameter = out_WormGearRootDiameter
        End If

        If (Double.IsInfinity(out_WormGearThroatDiameter) Or Double.IsNaN(out_WormGearThroatDiameter)) Then
            tempgeometrics.Struct_WormGearThroatDiameter = 0
        Else
            tempgeometrics.Struct_WormGearThroatDiameter = out_WormGearThroatDiameter
        End If

        If (Double.IsInfinity(out_LeadAngleOfWorm) Or Double.IsNaN(out_LeadAngleOfWorm)) Then
            tempgeometrics.Struct_WormHelixAngle = 0
        Else
            tempgeometrics.Struct_WormHelixAngle = out_LeadAngleOfWorm
        End If

        If (Double.IsInfinity(out_LeadAngleOfWorm) Or Double.IsNaN(out_LeadAngleOfWorm)) Then
            tempgeometrics.Struct_WormGearHelixAngle = 0
        Else
            tempgeometrics.Struct_WormGearHelixAngle = out_LeadAngleOfWorm
        End If

        If (Double.IsInfinity(out_LeadAngleOfWormGear) Or Double.IsNaN(out_LeadAngleOfWormGear)) Then
            tempgeometrics.Struct_LeadAngleOfWormGear = 0
        Else
            tempgeometrics.Struct_LeadAngleOfWormGear = out_LeadAngleOfWormGear
        End If

        If (Double.IsInfinity(out_TipReliefRadius) Or Double.IsNaN(out_TipReliefRadius)) Then
            tempgeometrics.Struct_TipReliefRadius = 0
        Else
            tempgeometrics.Struct_TipReliefRadius = out_TipReliefRadius
        End If

        If (Double.IsInfinity(out_RootReliefRadius) Or Double.IsNaN(out_RootReliefRadius)) Then
            tempgeometrics.Struct_RootReliefRadius = 0
        Else
            tempgeometrics.Struct_RootReliefRadius = out_RootReliefRadius
        End If

        If (Double.IsInfinity(out_WormGearWidth) Or Double.IsNaN(out_WormGearWidth)) Then
            tempgeometrics.Struct_WormGearWidth = 0
        Else
            tempgeometrics.Struct_WormGearWidth = out_WormGearWidth
        End If

        If (Double.IsInfinity(out_WormAxialPitch) Or Double.IsNaN(out_WormAxialPitch)) Then
            tempgeometrics.Struct_WormAxialPitch = 0
        Else
            tempgeometrics.Struct_WormAxialPitch = out_WormAxialPitch
        End If

        If (Double.IsInfinity(out_Wormlength) Or Double.IsNaN(out_Wormlength)) Then
            tempgeometrics.Struct_Wormlength = 0
        Else
            tempgeometrics.Struct_Wormlength = out_Wormlength
        End If

        If (Double.IsInfinity(out_LeadOfWorm) Or Double.IsNaN(out_LeadOfWorm)) Then
            tempgeometrics.Struct_LeadOfWorm = 0
        Else
            tempgeometrics.Struct_LeadOfWorm = out_LeadOfWorm
        End If

        If (Double.IsInfinity(out_AxialTooththickness) Or Double.IsNaN(out_AxialTooththickness)) Then
            tempgeometrics.Struct_AxialTooththickness = 0
        Else
            tempgeometrics.Struct_AxialTooththickness = out_AxialTooththickness
        End If

        If (Double.IsInfinity(out_NormalToothThickness) Or Double.IsNaN(out_NormalToothThickness)) Then
            tempgeometrics.Struct_NormalToothThickness = 0
        Else
            tempgeometrics.Struct_NormalToothThickness = out_NormalToothThickness
        End If


        If (Double.IsInfinity(out_WormGearAddendum) Or Double.IsNaN(out_WormGearAddendum)) Then
            tempgeometrics.Struct_WormGearAddendum = 0
        Else
            tempgeometrics.Struct_WormGearAddendum = out_WormGearAddendum
        End If

        If (Double.IsInfinity(out_WormAddendum) Or Double.IsNaN(out_WormAddendum)) Then
            tempgeometrics.Struct_WormAddendum = 0
        Else
            tempgeometrics.Struct_WormAddendum = out_WormAddendum
        End If

        If (Double.IsInfinity(out_WormDedendum) Or Double.IsNaN(out_WormDedendum)) Then
            tempgeometrics.Struct_WormDedendum = 0
        Else
            tempgeometrics.Struct_WormDedendum = out_WormDedendum
        End If

        If (Double.IsInfinity(Out_DepthOfWormThread) Or Double.IsNaN(Out_DepthOfWormThread)) Then
            tempgeometrics.Struct_DepthOfWormThread = 0
        Else
            tempgeometrics.Struct_DepthOfWormThread = Out_DepthOfWormThread
        End If

        If (Double.IsInfinity(Out_RunningClearance) Or Double.IsNaN(Out_RunningClearance)) Then
            tempgeometrics.Struct_RunningClearance = 0
        Else
            tempgeometrics.Struct_RunningClearance = Out_RunningClearance
        End If

        If (Double.IsInfinity(out_NormalForce) Or Double.IsNaN(out_NormalForce)) Then
            tempgeometrics.Struct_NormalForce = 0
        Else
            tempgeometrics.Struct_NormalForce = out_NormalForce
        End If

        If (Double.IsInfinity(out_WormGearTangetialForce) Or Double.IsNaN(out_WormGearTangetialForce)) Then
            tempgeometrics.Struct_TangetialForce = 0
        Else
            tempgeometrics.Struct_TangetialForce = out_WormGearTangetialForce
        End If

        If (Double.IsInfinity(out_RadialForce) Or Double.IsNaN(out_RadialForce)) Then
            tempgeometrics.Struct_RadialForce = 0
        Else
            tempgeometrics.Struct_RadialForce = out_RadialForce
        End If

        If (Double.IsInfinity(out_WormGearThrustForce) Or Double.IsNaN(out_WormGearThrustForce)) Then
            tempgeometrics.Struct_ThrustForce = 0
        Else
            tempgeometrics.Struct_ThrustForce = out_WormGearThrustForce
        End If

        If (Double.IsInfinity(out_WormGearSeparatingForce) Or Double.IsNaN(out_WormGearSeparatingForce)) Then
            tempgeometrics.Struct_SeparatingForce = 0
        Else
            tempgeometrics.Struct_SeparatingForce = out_WormGearSeparatingForce
        End If

        If (Double.IsInfinity(out_FactorOfSafetyPitting) Or Double.IsNaN(out_FactorOfSafetyPitting)) Then
            tempgeometrics.Struct_FactorOfSafetyPitting = 0
        Else
            tempgeometrics.Struct_FactorOfSafetyPitting = out_FactorOfSafetyPitting
        End If

        If (Double.IsInfinity(out_FactorOfSafetyBending) Or Double.IsNaN(out_FactorOfSafetyBending)) Then
            tempgeometrics.Struct_FactorOfSafetyBending = 0
        Else
            tempgeometrics.Struct_FactorOfSafetyBending = out_FactorOfSafetyBending
        End If

        If (Double.IsInfinity(out_FactorOfSafetyDeflection) Or Double.IsNaN(out_FactorOfSafetyDeflection)) Then
            tempgeometrics.Struct_FactorOfSafetyDeflection = 0
        Else
            tempgeometrics.Struct_FactorOfSafetyDeflection = out_FactorOfSafetyDeflection
        End If

        If (Double.IsInfinity(out_WormBendingStress) Or Double.IsNaN(out_WormBendingStress)) Then
            tempgeometrics.Struct_WormBendingStress = 0
        Else
            tempgeometrics.Struct_WormBendingStress = out_WormBendingStress
        End If

        If (Double.IsInfinity(out_AllowableWormBendingStress) Or Double.IsNaN(out_AllowableWormBendingStress)) Then
            tempgeometrics.Struct_AllowableWormBendingStress = 0
        Else
            tempgeometrics.Struct_AllowableWormBendingStress = out_AllowableWormBendingStress
        End If

        If (Double.IsInfinity(out_WormGearContactStress) Or Double.IsNaN(out_WormGearContactStress)) Then
            tempgeometrics.Struct_WormGearContactStress = 0
        Else
            tempgeometrics.Struct_WormGearContactStress = out_WormGearContactStress
        End If

        If (Double.IsInfinity(out_AllowableWormGearContactStress) Or Double.IsNaN(out_AllowableWormGearContactStress)) Then
            tempgeometrics.Struct_AllowableWormGearContactStress = 0
        Else
            tempgeometrics.Struct_AllowableWormGearContactStress = out_AllowableWormGearContactStress
        End If

        If (Double.IsInfinity(out_EquivalentLoad) Or Double.IsNaN(out_EquivalentLoad)) Then
            tempgeometrics.Struct_EquivalentLoad = 0
        Else
            tempgeometrics.Struct_EquivalentLoad = out_EquivalentLoad
        End If

        If (Double.IsInfinity(out_WormDeflection) Or Double.IsNaN(out_WormDeflection)) Then
            tempgeometrics.Struct_WormDeflection = 0
        Else
            tempgeometrics.Struct_WormDeflection = out_WormDeflection
        End If

        If (Double.IsInfinity(out_AllowableWormDeflection) Or Double.IsNaN(out_AllowableWormDeflection)) Then
            tempgeometrics.Struct_AllowableWormDeflection = 0
        Else
            tempgeometrics.Struct_AllowableWormDeflection = out_AllowableWormDeflection
        End If

        If (Double.IsInfinity(out_MinPermissibleTorqueWear) Or Double.IsNaN(out_MinPermissibleTorqueWear)) Then
            tempgeometrics.Struct_MinPermissibleTorqueWear = 0
        Else
            tempgeometrics.Struct_MinPermissibleTorqueWear = out_MinPermissibleTorqueWear
        End If

        If (Double.IsInfinity(out_MinPermissibleTorqueStrength) Or Double.IsNaN(out_MinPermissibleTorqueStrength)) Then
            tempgeometrics.Struct_MinPermissibleTorqueStrength = 0
        Else
            tempgeometrics.Struct_MinPermissibleTorqueStrength = out_MinPermissibleTorqueStrength
        End If

        If (Double.IsInfinity(out_PowerRatingWormGear) Or Double.IsNaN(out_PowerRatingWormGear)) Then
            tempgeometrics.Struct_PowerRatingWormGear = 0
        Else
            tempgeometrics.Struct_PowerRatingWormGear = out_PowerRatingWormGear
        End If

        If (Double.IsInfinity(out_CoefficientOfFriction) Or Double.IsNaN(out_CoefficientOfFriction)) Then
            tempgeometrics.Struct_CoefficientOfFriction = 0
        Else
            tempgeometrics.Struct_CoefficientOfFriction = out_CoefficientOfFriction
        End If

        If (Double.IsInfinity(out_EfficiencyWormDriving) Or Double.IsNaN(out_EfficiencyWormDriving)) Then
            tempgeometrics.Struct_EfficiencyWormDriving = 0
        Else
            tempgeometrics.Struct_EfficiencyWormDriving = out_EfficiencyWormDriving
        End If

        If (Double.IsInfinity(out_EfficiencywormGearDriving) Or Double.IsNaN(out_EfficiencywormGearDriving)) Then
            tempgeometrics.Struct_EfficiencywormGearDriving = 0
        Else
            tempgeometrics.Struct_EfficiencywormGearDriving = out_EfficiencywormGearDriving
        End If

        If (Double.IsInfinity(out_WormSpeedFactorWear) Or Double.IsNaN(out_WormSpeedFactorWear)) Then
            tempgeometrics.Struct_WormSpeedFactorWear = 0
        Else
            tempgeometrics.Struct_WormSpeedFactorWear = out_WormSpeedFactorWear
        End If

        If (Double.IsInfinity(out_WormGearSpeedFactorWear) Or Double.IsNaN(out_WormGearSpeedFactorWear)) Then
            tempgeometrics.Struct_WormGearSpeedFactorWear = 0
        Else
            tempgeometrics.Struct_WormGearSpeedFactorWear = out_WormGearSpeedFactorWear
        End If

        If (Double.IsInfinity(out_WormSpeedFactorStrength) Or Double.IsNaN(out_WormSpeedFactorStrength)) Then
            tempgeometrics.Struct_WormSpeedFactorStrength = 0
        Else
            tempgeometrics.Struct_WormSpeedFactorStrength = out_WormSpeedFactorStrength
        End If

        If (Double.IsInfinity(out_WormGearSpeedFactorStrength) Or Double.IsNaN(out_WormGearSpeedFactorStrength)) Then
            tempgeometrics.Struct_WormGearSpeedFactorStrength = 0
        Else
            tempgeometrics.Struct_WormGearSpeedFactorStrength = out_WormGearSpeedFactorStrength
        End If

        If (Double.IsInfinity(out_ZoneFactor) Or Double.IsNaN(out_ZoneFactor)) Then
            tempgeometrics.Struct_ZoneFactor = 0
        Else
            tempgeometrics.Struct_ZoneFactor = out_ZoneFactor
        End If

        If (Double.IsInfinity(out_LocationFactorEquivalentLoad) Or Double.IsNaN(out_LocationFactorEquivalentLoad)) Then
            tempgeometrics.Struct_LocationFactorEquivalentLoad = 0
        Else
            tempgeometrics.Struct_LocationFactorEquivalentLoad = out_LocationFactorEquivalentLoad
        End If

        If (Double.IsInfinity(out_TemperatureSafetyFactor) Or Double.IsNaN(out_TemperatureSafetyFactor)) Then
            tempgeometrics.Struct_TemperatureSafetyFactor = 0
        Else
            tempgeometrics.Struct_TemperatureSafetyFactor = out_TemperatureSafetyFactor
        End If

        If (Double.IsInfinity(out_BendingStressFactor) Or Double.IsNaN(out_BendingStressFactor)) Then
            tempgeometrics.Struct_BendingStressFactor = 0
        Else
            tempgeometrics.Struct_BendingStressFactor = out_BendingStressFactor
        End If


        If (Double.IsInfinity(out_GeometryFactor) Or Double.IsNaN(out_GeometryFactor)) Then
            tempgeometrics.Struct_GeometryFactor = 0
        Else
            tempgeometrics.Struct_GeometryFactor = out_GeometryFactor
        End If

        If (Double.IsInfinity(out_MaterialFactor) Or Double.IsNaN(out_MaterialFactor)) Then
            tempgeometrics.Struct_MaterialFactor = 0
        Else
            tempgeometrics.Struct_MaterialFactor = out_MaterialFactor
        End If

        If (Double.IsInfinity(out_RoughnessFactor) Or Double.IsNaN(out_RoughnessFactor)) Then
            tempgeometrics.Struct_RoughnessFactor = 0
        Else
            tempgeometrics.Struct_RoughnessFactor = out_RoughnessFactor
        End If

        If (Double.IsInfinity(out_LubricantFactor) Or Double.IsNaN(out_LubricantFactor)) Then
            tempgeometrics.Struct_LubricantFactor = 0
        Else
            tempgeometrics.Struct_LubricantFactor = out_LubricantFactor
        End If

        If (Double.IsInfinity(out_VelocityFactor) Or Double.IsNaN(out_VelocityFactor)) Then
            tempgeometrics.Struct_VelocityFactor = 0
        Else
            tempgeometrics.Struct_VelocityFactor = out_VelocityFactor
        End If

        If (Double.IsInfinity(out_ContactStressFactor) Or Double.IsNaN(out_ContactStressFactor)) Then
            tempgeometrics.Struct_ContactStressFactor = 0
        Else
            tempgeometrics.Struct_ContactStressFactor = out_ContactStressFactor
        End If

        If (Double.IsInfinity(out_OilFactor) Or Double.IsNaN(out_OilFactor)) Then
            tempgeometrics.Struct_OilFactor = 0
        Else
            tempgeometrics.Struct_OilFactor = out_OilFactor
        End If

        If (Double.IsInfinity(out_ContactRatioFactor) Or Double.IsNaN(out_ContactRatioFactor)) Then
            tempgeometrics.Struct_ContactRatioFactor = 0
        Else
            tempgeometrics.Struct_ContactRatioFactor = out_ContactRatioFactor
        End If

        If (Double.IsInfinity(out_FormFactor) Or Double.IsNaN(out_FormFactor)) Then
            tempgeometrics.Struct_FormFactor = 0
        Else
            tempgeometrics.Struct_FormFactor = out_FormFactor
        End If

        If (Double.IsInfinity(out_HelixAngleFactor) Or Double.IsNaN(out_HelixAngleFactor)) Then
            tempgeometrics.Struct_HelixAngleFactor = 0
        Else
            tempgeometrics.Struct_HelixAngleFactor = out_HelixAngleFactor
        End If

        If (Double.IsInfinity(out_LifeFactor) Or Double.IsNaN(out_LifeFactor)) Then
            tempgeometrics.Struct_LifeFactor = 0
        Else
            tempgeometrics.Struct_LifeFactor = out_LifeFactor
        End If

        ' Compared with the root diameter after zeroing, so a NaN or infinite root becomes 0 and
        ' any positive hole diameter fails here. This is the only geometry test that also adds a
        ' failure code (6).
        If (gWormGearMountingHoleDia > tempgeometrics.Struct_WormGearRootDiameter) Then
            tempgeometrics.Struct_IsGeometryFail = True
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If

        If (tempgeometrics.Struct_IsGeometryFail = False) Then
            ' Checked only if the hole test passed. A non-positive worm length, worm teeth,
            ' outside diameter, pitch diameter, axial pitch or thread depth sets the flag without
            ' adding a code. Teeth come from the fields set in Calculate; the rest come from the
            ' zeroed structure.
            If (tempgeometrics.Struct_Wormlength <= 0 Or out_WormTeeth <= 0 Or tempgeometrics.Struct_WormOutsideDiameter <= 0 Or _
            tempgeometrics.Struct_WormPitchDiameter <= 0 Or tempgeometrics.Struct_WormAxialPitch <= 0 Or tempgeometrics.Struct_DepthOfWormThread <= 0) Then
                tempgeometrics.Struct_IsGeometryFail = True
            End If
        End If

        If (tempgeometrics.Struct_IsGeometryFail = False) Then
            ' The same test for the gear: face width, teeth, outside diameter and pitch diameter.
            If (tempgeometrics.Struct_WormGearWidth <= 0 Or out_WormGearTeeth <= 0 Or tempgeometrics.Struct_WormGearOutsideDiameter <= 0 Or _
            tempgeometrics.Struct_WormGearPitchDiameter <= 0) Then
                tempgeometrics.Struct_IsGeometryFail = True
            End If
        End If

        ' FailureString carries every code appended during this run, in the order the checks ran.
        ' For example, an ANSI run failing the power rating, bending and deflection checks gives
        ' "3##1##2##".
        tempgeometrics.Struct_FailureString = FailureString
        GetOutputsAll = tempgeometrics

    End Function

End Module
