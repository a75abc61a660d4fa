' Sizes a roller chain drive with two or three sprockets. Calculate opens the database connection
' for the chosen standard, passes the inputs to prepChains_CD_2 or prepChains_CD_3, and packs the
' results with GetOutputsAll. Both prep routines follow the same order: reset the results, check
' the strand count, complete power, torque and speed, read the chain dimensions from the
' standard's table, work out the sprocket geometry for the chosen design mode, compute the forces,
' then run the power-rating and load-coefficient checks. All results pass through module-level
' Out_ fields and the shared connection rado, so every helper must run inside Calculate while the
' connection is open and after ClearAllVariables. Each failed check appends its code and "##" to
' FailureString, which ends up in the returned structure.
Option Strict Off
Option Explicit On
Imports PriteRa.Chains.ChainsInterpolation
Module Chains_Cal
    ''' <summary>
    ''' Supplies FormatNumber, which turns link counts, tooth counts, arcs and interpolation inputs
    ''' into whole numbers throughout the module. Calculate builds a fresh instance on each call and
    ''' sets it to Nothing in its Finally block, so the helpers can only use it while a calculation
    ''' is running.
    ''' </summary>
    Dim regionalObj As New SEERCommon.SEERReginalSetttingsClass(DataBaseName:="DTSEERV19")
#Region "PI"
    ''' <summary>
    ''' Used to convert degrees to radians (PI / 180) and in the rpm-based torque, speed,
    ''' chain-speed and link-count formulas.
    ''' </summary>
    Private Const PI As Double = 3.141592653589793
#End Region
#Region "Variable Declaration"
    ''' <summary>
    ''' Module-wide adapter, data set and command shared by the ANSI table reader and
    ''' Cal_InterPolation. The ISO, DIN and JIS readers declare local adapters and data sets with
    ''' the same names but still reuse SqlCommand. Readers copy each returned row in turn, so the
    ''' values of the last row in the table are the ones kept.
    ''' </summary>
    Private DataAdapter1 As New SQLite.SQLiteDataAdapter
    Private DataSet1 As New DataSet
    Private SqlCommand As New SQLite.SQLiteCommand
    ''' <summary>
    ''' Chainweight and MinTensileForce are read from the chain dimension row for the chosen strand
    ''' count. Chainweight feeds the centrifugal force and MinTensileForce the static safety
    ''' coefficient. ClearAllVariables does not reset them, so a strand count with no matching
    ''' column keeps the values from the previous read.
    ''' </summary>
    Private Chainweight, MinTensileForce, E1, E2, E3, BT, BL_max, B_density, B_CsArea As Double
    Private A_var, B_var, C_var As Double
    Private Dia_dr, Kb, Kd As Double
    ''' <summary>
    ''' Minimum center distances from MinimumCD_2 for each sprocket pair. Criteria_1 and Criteria_2
    ''' compare them with the given distances, and Criteria_2 starts the 2-3 distance from MinCD_23
    ''' before passing these values on to getCD_3.
    ''' </summary>
    Private MinCD_12, MinCD_13, MinCD_23 As Double
    Private i As Int16
#End Region
#Region "Input Variables Declaration for Sprocket_1"
    Dim str1, str2, str3 As String
#End Region
#Region "Input Variables Declaration for Sprocket_2"
    ''' <summary>
    ''' Tempstr1 holds the SQL text each chain-parameter reader builds before assigning it to
    ''' SqlCommand. It is module-level, so a reader that matches no branch runs whatever text it
    ''' last held.
    ''' </summary>
    Dim Tempstr1, Tempstr2, Tempstr3 As String
#End Region
#Region "Input Variables Declaration for Sprocket_3"
    Dim BeltType As String
    Dim CPW As Double
    ''' <summary>
    ''' X is the pitch-diameter difference over twice the center distance in the two-sprocket
    ''' arc-of-contact step. It is always taken as larger minus smaller, so it is never negative.
    ''' </summary>
    Dim Mu, X As Double
    Dim E_x As Double
    ''' <summary>
    ''' R_Exp is the link count predicted for a trial center distance, and L_Exp is the link count
    ''' the caller gave. The links-known modes of prepChains_CD_2 compare the two and step the
    ''' distance until R_Exp passes L_Exp.
    ''' </summary>
    Dim L_Exp, R_Exp As Double
    Dim Start_PitchDia, End_PitchDia, Start_PowerPitchDia, End_PowerPitchDia As Double
    Private PowerDia_Limit As Int32
#End Region
#Region "Output Variables Declaration"
    Private SpeedRange As Int16
    ''' <summary>
    ''' getFoulLength writes this as a side effect, and the three-sprocket criteria read it. A value
    ''' of -1 means no foul check is needed, 0 means the distances cannot form a triangle, and any
    ''' other value is a clearance to compare with half the tip diameter of sprocket 1.
    ''' </summary>
    Private FoulLength As Double
    ''' <summary>
    ''' FailureNumber holds the last code raised. FailureString holds every code raised during one
    ''' calculation, each followed by "##", in the order the checks ran. For example, corrected
    ''' power below design power followed by a static coefficient below the table minimum gives
    ''' "2##3##".
    ''' </summary>
    Private FailureNumber As Int32
    Private FailureString As String
    ''' <summary>
    ''' Results of one calculation, written by the prep routines and their helpers and read by
    ''' GetOutputsAll. The suffixes _S1, _S2 and _S3 refer to sprockets 1 to 3, and 12, 13 and 23
    ''' refer to sprocket pairs.
    ''' </summary>
    Private Out_Speed_S1, Out_Speed_S2, Out_Speed_S3 As Double
    Private Out_Torque_S1, Out_Torque_S2, Out_Torque_S3 As Double
    Private Out_ArcOfContact_S1, Out_ArcOfContact_S2, Out_ArcOfContact_S3 As Double
    Private Out_ContCorrFactor_S1, Out_ContCorrFactor_S2, Out_ContCorrFactor_S3 As Double
    Private Out_NoOfTeeth_S1, Out_NoOfTeeth_S2, Out_NoOfTeeth_S3 As Double
    Private Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3 As Double
    Private Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2, Out_MaxTipDiameter_S3 As Double
    Private Out_MinTipDiameter_S1, Out_MinTipDiameter_S2, Out_MinTipDiameter_S3 As Double
    Private Out_MaxRollerSeatAngle_S1, Out_MaxRollerSeatAngle_S2, Out_MaxRollerSeatAngle_S3 As Double
    Private Out_MinRollerSeatAngle_S1, Out_MinRollerSeatAngle_S2, Out_MinRollerSeatAngle_S3 As Double
    Private Out_MaxToothFlankRadius_S1, Out_MaxToothFlankRadius_S2, Out_MaxToothFlankRadius_S3 As Double
    Private Out_MinToothFlankRadius_S1, Out_MinToothFlankRadius_S2, Out_MinToothFlankRadius_S3 As Double
    Private Out_MaxRollerSeatingRadius_S1, Out_MaxRollerSeatingRadius_S2, Out_MaxRollerSeatingRadius_S3 As Double
    Private Out_MinRollerSeatingRadius_S1, Out_MinRollerSeatingRadius_S2, Out_MinRollerSeatingRadius_S3 As Double
    Private Out_MinRootDiameter_S1, Out_MinRootDiameter_S2, Out_MinRootDiameter_S3 As Double
    Private Out_MaxShroudDiameter_S1, Out_MaxShroudDiameter_S2, Out_MaxShroudDiameter_S3 As Double
    Private Out_ToothWidth As Double
    Private Out_TransversePitch As Double
    Private Out_ToothSideRelief As Double
    Private Out_WidthOverTeeth As Double
    Private Out_ToothSideRadius As Double
    Private Out_ChainPitch, Out_RollerDiameter, Out_WidthInnerPlate, Out_BearingPinDiameter, Out_BushBore, Out_ChainPathDepth, Out_InnerPlateDepth As Double
    Private Out_WidthInnerLink As Double
    Private Out_WidthOuterPlate As Double
    Private Out_TrRatio_12, Out_TrRatio_13 As Double
    Private Out_CenterDistance_12, Out_CenterDistance_13, Out_CenterDistance_23 As Double
    ''' <summary>
    ''' Corrected center distances: the distance after the link count has been made whole (and even,
    ''' when asked), or the distance stepped outward in the links-known modes. They stay 0 when no
    ''' correction step runs.
    ''' </summary>
    Private Out_CD12Corrected, Out_CD13Corrected, Out_CD23Corrected As Double
    Private Out_InputPower, Out_DesignPower, Out_PowerRating As Double
    Private Out_NoOfChainStrands As Double
    Private Out_NoOfChainLinks As Double
    Private Out_ChainLength As Double
    Private Out_TractiveForce As Double
    Private Out_CentrifugalForce As Double
    Private Out_TotalTensileForce As Double
    Private Out_circumferetialVelocity As Double
    Private Out_StaticCoefficient As Double
    Private Out_DynamicCoefficient As Double
    Private Out_CalJointPressure As Double
    Private Out_AllowJointPressure As Double
    Private Out_CalCorrectedPower As Double
    Private Out_MultipleStrandFactor As Double
    Private Out_ToothCorrectionFactor As Double
    Private Out_StrengthCheck As Boolean
    Private Out_CalChainLife As Double
    Private Out_PinsPlateLife As Double
    Private Out_RollersBushLife As Double
#End Region
#Region "FetchValues_Interpolation"
    Private Ret As Double
    Private GeometryFlag As Integer
#End Region
#Region "ClearAllVariables"
    ''' <summary>
    ''' Zeroes every Out_ result and clears FailureNumber and FailureString, so a calculation
    ''' carries over neither values nor failure codes from the previous one, because all of them
    ''' live in module fields that persist between calls. Both prep routines call it before anything
    ''' else is written. Chainweight, MinTensileForce, the MinCD fields, FoulLength and the working
    ''' fields such as X are not reset here.
    ''' </summary>
    Function ClearAllVariables()
        Out_Speed_S1 = 0
        Out_Speed_S2 = 0
        Out_Speed_S3 = 0
        Out_Torque_S1 = 0
        Out_Torque_S2 = 0
        Out_Torque_S3 = 0
        Out_ArcOfContact_S1 = 0
        Out_ArcOfContact_S2 = 0
        Out_ArcOfContact_S3 = 0
        Out_ContCorrFactor_S1 = 0
        Out_ContCorrFactor_S2 = 0
        Out_ContCorrFactor_S3 = 0
        Out_NoOfTeeth_S1 = 0
        Out_NoOfTeeth_S2 = 0
        Out_NoOfTeeth_S3 = 0
        Out_PitchDiameter_S1 = 0
        Out_PitchDiameter_S2 = 0
        Out_PitchDiameter_S3 = 0
        Out_MaxTipDiameter_S1 = 0
        Out_MaxTipDiameter_S2 = 0
        Out_MaxTipDiameter_S3 = 0
        Out_MinTipDiameter_S1 = 0
        Out_MinTipDiameter_S2 = 0
        Out_MinTipDiameter_S3 = 0
        Out_MaxRollerSeatAngle_S1 = 0
        Out_MaxRollerSeatAngle_S2 = 0
        Out_MaxRollerSeatAngle_S3 = 0
        Out_MinRollerSeatAngle_S1 = 0
        Out_MinRollerSeatAngle_S2 = 0
        Out_MinRollerSeatAngle_S3 = 0
        Out_MaxToothFlankRadius_S1 = 0
        Out_MaxToothFlankRadius_S2 = 0
        Out_MaxToothFlankRadius_S3 = 0
        Out_MinToothFlankRadius_S1 = 0
        Out_MinToothFlankRadius_S2 = 0
        Out_MinToothFlankRadius_S3 = 0
        Out_MaxRollerSeatingRadius_S1 = 0
        Out_MaxRollerSeatingRadius_S2 = 0
        Out_MaxRollerSeatingRadius_S3 = 0
        Out_MinRollerSeatingRadius_S1 = 0
        Out_MinRollerSeatingRadius_S2 = 0
        Out_MinRollerSeatingRadius_S3 = 0
        Out_MinRootDiameter_S1 = 0
        Out_MinRootDiameter_S2 = 0
        Out_MinRootDiameter_S3 = 0
        Out_MaxShroudDiameter_S1 = 0
        Out_MaxShroudDiameter_S2 = 0
        Out_MaxShroudDiameter_S3 = 0
        Out_ToothWidth = 0
        Out_TransversePitch = 0
        Out_ToothSideRelief = 0
        Out_WidthOverTeeth = 0
        Out_ToothSideRadius = 0
        Out_ChainPitch = 0
        Out_RollerDiameter = 0
        Out_WidthInnerPlate = 0
        Out_BearingPinDiameter = 0
        Out_BushBore = 0
        Out_ChainPathDepth = 0
        Out_InnerPlateDepth = 0
        Out_WidthInnerLink = 0
        Out_WidthOuterPlate = 0
        Out_TrRatio_12 = 0
        Out_TrRatio_13 = 0
        Out_CenterDistance_12 = 0
        Out_CenterDistance_13 = 0
        Out_CenterDistance_23 = 0
        Out_CD12Corrected = 0
        Out_CD13Corrected = 0
        Out_CD23Corrected = 0
        Out_InputPower = 0
        Out_DesignPower = 0
        Out_PowerRating = 0
        Out_NoOfChainStrands = 0
        Out_NoOfChainLinks = 0
        Out_ChainLength = 0
        Out_TractiveForce = 0
        Out_CentrifugalForce = 0
        Out_TotalTensileForce = 0
        Out_circumferetialVelocity = 0
        Out_StaticCoefficient = 0
        Out_DynamicCoefficient = 0
        Out_CalJointPressure = 0
        Out_AllowJointPressure = 0
        Out_CalCorrectedPower = 0
        Out_MultipleStrandFactor = 0
        Out_ToothCorrectionFactor = 0
        Out_StrengthCheck = False
        Out_CalChainLife = 0
        Out_PinsPlateLife = 0
        Out_RollersBushLife = 0
        ' Clearing the failure state here as well as in Calculate means a prep routine called on
        ' its own still starts with an empty code list.
        FailureNumber = 0
        FailureString = ""
    End Function
#End Region
    ''' <summary>
    ''' Entry point: opens the connection for the chosen standard, routes the inputs to the two- or
    ''' three-sprocket routine, and returns the packed outputs. The same argument slot carries
    ''' different quantities depending on the mode. With DMethodFlag 0 the values passed for
    ''' sprockets 2 and 3 are tooth counts; with DMethodFlag 1 they are transmission ratios. With
    ''' DCriteriaFlag 1 the link count takes the place of one center distance (1-2 for two
    ''' sprockets, 2-3 for three). Any exception is caught, and the function then returns its type's
    ''' default value.
    ''' </summary>
    Function Calculate(ByVal stdChoosen As Int16, ByVal DCriteriaFlag As Int16, ByVal DMethodFlag As Int16, ByVal LoadFlag As Int16, ByVal NoOfChainLinksFlag As Int16, ByVal NoOfChainLinks As Double, ByVal Power As Double, ByVal Torque As Double, ByVal Speed As Double, ByVal Efficiency As Double, _
                       ByVal ServiceFactor As Double, ByVal ApplicationFactor As Double, ByVal ChainTypeID As Int16, ByVal ChainNumberID As Int16, ByVal TrRatio12 As Double, ByVal TrRatio13 As Double, ByVal NoOfTeeth_S1 As Double, ByVal NoOfTeeth_S2 As Double, ByVal NoOfTeeth_S3 As Double, ByVal NoOfStrands As Int16, _
                       ByVal CenterDistance12 As Double, ByVal CenterDistance13 As Double, ByVal CenterDistance23 As Double, ByVal NoOfSprockets As Int16, ByVal CDFlag13 As Int32, ByVal CDFlag23 As Int32, _
                       ByVal MountingHD_1 As Double, ByVal MountingHD_2 As Double, ByVal MountingHD_3 As Double) As clsChainsC.Struct_ChainsOutputs
        Try
            ' Fresh regional-settings and database objects for each call. The Finally block sets
            ' both to Nothing, so no code outside a running Calculate can use them.
            regionalObj = New SEERCommon.SEERReginalSetttingsClass(DataBaseName:="DTSEERV19")
            dbObj = New SEERCommon.SEERDataBaseClass(DataBaseName:="DTSEERV19")
            ' OpenConnection receives the standard number. The connection it returns, rado, is the
            ' one every table read and interpolation lookup in this module uses.
            rado = dbObj.OpenConnection(stdChoosen)
            FailureString = ""
            FailureNumber = 0
            If Not IsNothing(rado) Then
                ' The chain number is shifted up by one before use, so the value passed in is one
                ' less than the table ID queried and the ID tested in every Select Case below. For
                ' example, 0 from the caller selects ID 1.
                ChainNumberID = ChainNumberID + 1
                ' A sprocket count other than 2 or 3, or a flag pair outside 0 and 1, runs no
                ' calculation and does not call ClearAllVariables. GetOutputsAll then reports
                ' whatever the Out_ fields already hold.
                If NoOfSprockets = 2 Then
                    If (DCriteriaFlag = 0 And DMethodFlag = 0) Then
                        prepChains_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, NoOfChainLinksFlag, Power, Torque, Speed, Efficiency, ServiceFactor, ApplicationFactor, ChainTypeID, ChainNumberID, NoOfTeeth_S1, NoOfTeeth_S2, NoOfStrands, CenterDistance12)
                    ElseIf (DCriteriaFlag = 1 And DMethodFlag = 0) Then
                        ' Links known: NoOfChainLinks goes into the slot that carries
                        ' CenterDistance12 in the distances-known mode.
                        prepChains_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, NoOfChainLinksFlag, Power, Torque, Speed, Efficiency, ServiceFactor, ApplicationFactor, ChainTypeID, ChainNumberID, NoOfTeeth_S1, NoOfTeeth_S2, NoOfStrands, NoOfChainLinks)
                    ElseIf (DCriteriaFlag = 0 And DMethodFlag = 1) Then
                        ' Ratio known: TrRatio12 takes the slot that carries NoOfTeeth_S2 in the
                        ' first mode.
                        prepChains_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, NoOfChainLinksFlag, Power, Torque, Speed, Efficiency, ServiceFactor, ApplicationFactor, ChainTypeID, ChainNumberID, NoOfTeeth_S1, TrRatio12, NoOfStrands, CenterDistance12)
                    ElseIf (DCriteriaFlag = 1 And DMethodFlag = 1) Then
                        prepChains_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, NoOfChainLinksFlag, Power, Torque, Speed, Efficiency, ServiceFactor, ApplicationFactor, ChainTypeID, ChainNumberID, NoOfTeeth_S1, TrRatio12, NoOfStrands, NoOfChainLinks)
                    End If
                ElseIf NoOfSprockets = 3 Then
                    If (DCriteriaFlag = 0 And DMethodFlag = 0) Then
                        Ret = prepChains_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, NoOfChainLinksFlag, Power, Torque, Speed, Efficiency, ServiceFactor, ApplicationFactor, ChainTypeID, ChainNumberID, NoOfTeeth_S1, NoOfTeeth_S2, NoOfTeeth_S3, NoOfStrands, CenterDistance12, CenterDistance13, CenterDistance23, CDFlag13, CDFlag23)
                    ElseIf (DCriteriaFlag = 1 And DMethodFlag = 0) Then
                        ' For three sprockets with links known, NoOfChainLinks goes into the slot
                        ' of CenterDistance23, and Criteria_2 derives the 2-3 distance itself.
                        Ret = prepChains_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, NoOfChainLinksFlag, Power, Torque, Speed, Efficiency, ServiceFactor, ApplicationFactor, ChainTypeID, ChainNumberID, NoOfTeeth_S1, NoOfTeeth_S2, NoOfTeeth_S3, NoOfStrands, CenterDistance12, CenterDistance13, NoOfChainLinks, CDFlag13, CDFlag23)
                    ElseIf (DCriteriaFlag = 0 And DMethodFlag = 1) Then
                        Ret = prepChains_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, NoOfChainLinksFlag, Power, Torque, Speed, Efficiency, ServiceFactor, ApplicationFactor, ChainTypeID, ChainNumberID, NoOfTeeth_S1, TrRatio12, TrRatio13, NoOfStrands, CenterDistance12, CenterDistance13, CenterDistance23, CDFlag13, CDFlag23)
                    ElseIf (DCriteriaFlag = 1 And DMethodFlag = 1) Then
                        Ret = prepChains_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, NoOfChainLinksFlag, Power, Torque, Speed, Efficiency, ServiceFactor, ApplicationFactor, ChainTypeID, ChainNumberID, NoOfTeeth_S1, TrRatio12, TrRatio13, NoOfStrands, CenterDistance12, CenterDistance13, NoOfChainLinks, CDFlag13, CDFlag23)
                    End If
                End If
                ' The outputs are packed only when the connection opened. The mounting checks
                ' there add codes 13 to 15 after the codes the calculation raised.
                Calculate = GetOutputsAll(MountingHD_1, MountingHD_2, MountingHD_3, NoOfSprockets)
            Else
                If rado IsNot Nothing AndAlso rado.State = ConnectionState.Open Then
                    rado.Close()
                End If
            End If
        Catch ex As Exception
        Finally
            ' Runs after success and after a caught exception alike, closing the shared
            ' connection, so no table read can happen once Calculate returns.
            If rado IsNot Nothing AndAlso rado.State = ConnectionState.Open Then
                rado.Close()
            End If
            rado = Nothing
            regionalObj = Nothing
            dbObj = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Copies every Out_ field into the output structure, replacing NaN or infinite results with 0.
    ''' It then checks that each hub fits inside its sprocket and that the key geometry values are
    ''' positive. Earlier divisions by a zero pitch, tooth count, speed or area produce such values,
    ''' so the caller receives zeros instead. A hub that is too large adds code 13, 14 or 15 to
    ''' FailureString. The positivity checks only set IsGeometryFailed.
    ''' </summary>
    Function GetOutputsAll(ByVal gMountingHD_1 As Double, ByVal gMountingHD_2 As Double, ByVal gMountingHD_3 As Double, ByVal gNoOfSprockets As Int16) As clsChainsC.Struct_ChainsOutputs
        Dim Mounting_HD(2) As Double
        Dim objStruct As clsChainsC.Struct_ChainsOutputs

        ' Each field is copied unless it is NaN or infinite, in which case 0 is stored. For
        ' example, an input speed of 0 makes Out_Torque_S1 = 60000·P/0 infinite, so
        ' Struct_Torque_S1 becomes 0.
        If Double.IsInfinity(Out_Speed_S1) Or Double.IsNaN(Out_Speed_S1) = True Then
            objStruct.Struct_Speed_S1 = 0
        Else
            objStruct.Struct_Speed_S1 = Out_Speed_S1
        End If
        If Double.IsInfinity(Out_Speed_S2) Or Double.IsNaN(Out_Speed_S2) = True Then
            objStruct.Struct_Speed_S2 = 0
        Else
            objStruct.Struct_Speed_S2 = Out_Speed_S2
        End If
        If Double.IsInfinity(Out_Speed_S3) Or Double.IsNaN(Out_Speed_S3) = True Then
            objStruct.Struct_Speed_S3 = 0
        Else
            objStruct.Struct_Speed_S3 = Out_Speed_S3
        End If
        If Double.IsInfinity(Out_Torque_S1) Or Double.IsNaN(Out_Torque_S1) = True Then
            objStruct.Struct_Torque_S1 = 0
        Else
            objStruct.Struct_Torque_S1 = Out_Torque_S1
        End If
        If Double.IsInfinity(Out_Torque_S2) Or Double.IsNaN(Out_Torque_S2) = True Then
            objStruct.Struct_Torque_S2 = 0
        Else
            objStruct.Struct_Torque_S2 = Out_Torque_S2
        End If
        If Double.IsInfinity(Out_Torque_S3) Or Double.IsNaN(Out_Torque_S3) = True Then
            objStruct.Struct_Torque_S3 = 0
        Else
            objStruct.Struct_Torque_S3 = Out_Torque_S3
        End If
        If Double.IsInfinity(Out_ArcOfContact_S1) Or Double.IsNaN(Out_ArcOfContact_S1) = True Then
            objStruct.Struct_ArcOfContact_S1 = 0
        Else
            objStruct.Struct_ArcOfContact_S1 = Out_ArcOfContact_S1
        End If
        If Double.IsInfinity(Out_ArcOfContact_S2) Or Double.IsNaN(Out_ArcOfContact_S2) = True Then
            objStruct.Struct_ArcOfContact_S2 = 0
        Else
            objStruct.Struct_ArcOfContact_S2 = Out_ArcOfContact_S2
        End If
        If Double.IsInfinity(Out_ArcOfContact_S3) Or Double.IsNaN(Out_ArcOfContact_S3) = True Then
            objStruct.Struct_ArcOfContact_S3 = 0
        Else
            objStruct.Struct_ArcOfContact_S3 = Out_ArcOfContact_S3
        End If
        If Double.IsInfinity(Out_ContCorrFactor_S1) Or Double.IsNaN(Out_ContCorrFactor_S1) = True Then
        Else
            objStruct.Struct_ContCorrFactor_S1 = Out_ContCorrFactor_S1
        End If
        If Double.IsInfinity(Out_ContCorrFactor_S2) Or Double.IsNaN(Out_ContCorrFactor_S2) = True Then
        Else
            objStruct.Struct_ContCorrFactor_S2 = Out_ContCorrFactor_S2
        End If
        If Double.IsInfinity(Out_ContCorrFactor_S3) Or Double.IsNaN(Out_ContCorrFactor_S3) = True Then
        Else
            objStruct.Struct_ContCorrFactor_S3 = Out_ContCorrFactor_S3
        End If
        If Double.IsInfinity(Out_NoOfTeeth_S1) Or Double.IsNaN(Out_NoOfTeeth_S1) = True Then
            objStruct.Struct_NoOfTeeeth_S1 = 0
        Else
            objStruct.Struct_NoOfTeeeth_S1 = Out_NoOfTeeth_S1
        End If
        If Double.IsInfinity(Out_NoOfTeeth_S2) Or Double.IsNaN(Out_NoOfTeeth_S2) = True Then
            objStruct.Struct_NoOfTeeeth_S2 = 0
        Else
            objStruct.Struct_NoOfTeeeth_S2 = Out_NoOfTeeth_S2
        End If
        If Double.IsInfinity(Out_NoOfTeeth_S3) Or Double.IsNaN(Out_NoOfTeeth_S3) = True Then
            objStruct.Struct_NoOfTeeeth_S3 = 0
        Else
            objStruct.Struct_NoOfTeeeth_S3 = Out_NoOfTeeth_S3
        End If
        If Double.IsInfinity(Out_PitchDiameter_S1) Or Double.IsNaN(Out_PitchDiameter_S1) = True Then
            objStruct.Struct_PitchDiameter_S1 = 0
        Else
            objStruct.Struct_PitchDiameter_S1 = Out_PitchDiameter_S1
        End If
        If Double.IsInfinity(Out_PitchDiameter_S2) Or Double.IsNaN(Out_PitchDiameter_S2) = True Then
            objStruct.Struct_PitchDiameter_S2 = 0
        Else
            objStruct.Struct_PitchDiameter_S2 = Out_PitchDiameter_S2
        End If
        If Double.IsInfinity(Out_PitchDiameter_S3) Or Double.IsNaN(Out_PitchDiameter_S3) = True Then
            objStruct.Struct_PitchDiameter_S3 = 0
        Else
            objStruct.Struct_PitchDiameter_S3 = Out_PitchDiameter_S3
        End If
        If Double.IsInfinity(Out_MaxTipDiameter_S1) Or Double.IsNaN(Out_MaxTipDiameter_S1) = True Then
            objStruct.Struct_MaxTipDiameter_S1 = 0
        Else
            objStruct.Struct_MaxTipDiameter_S1 = Out_MaxTipDiameter_S1
        End If
        If Double.IsInfinity(Out_MaxTipDiameter_S2) Or Double.IsNaN(Out_MaxTipDiameter_S2) = True Then
            objStruct.Struct_MaxTipDiameter_S2 = 0
        Else
            objStruct.Struct_MaxTipDiameter_S2 = Out_MaxTipDiameter_S2
        End If
        If Double.IsInfinity(Out_MaxTipDiameter_S3) Or Double.IsNaN(Out_MaxTipDiameter_S3) = True Then
            objStruct.Struct_MaxTipDiameter_S3 = 0
        Else
            objStruct.Struct_MaxTipDiameter_S3 = Out_MaxTipDiameter_S3
        End If
        If Double.IsInfinity(Out_MinTipDiameter_S1) Or Double.IsNaN(Out_MinTipDiameter_S1) = True Then
            objStruct.Struct_MinTipDiameter_S1 = 0
        Else
            objStruct.Struct_MinTipDiameter_S1 = Out_MinTipDiameter_S1
        End If
        If Double.IsInfinity(Out_MinTipDiameter_S2) Or Double.IsNaN(Out_MinTipDiameter_S2) = True Then
            objStruct.Struct_MinTipDiameter_S2 = 0
        Else
            objStruct.Struct_MinTipDiameter_S2 = Out_MinTipDiameter_S2
        End If
        If Double.IsInfinity(Out_MinTipDiameter_S3) Or Double.IsNaN(Out_MinTipDiameter_S3) = True Then
            objStruct.Struct_MinTipDiameter_S3 = 0
        Else
            objStruct.Struct_MinTipDiameter_S3 = Out_MinTipDiameter_S3
        End If
        If Double.IsInfinity(Out_MaxRollerSeatAngle_S1) Or Double.IsNaN(Out_MaxRollerSeatAngle_S1) = True Then
            objStruct.Struct_MaxRollerSeatAngle_S1 = 0
        Else
            objStruct.Struct_MaxRollerSeatAngle_S1 = Out_MaxRollerSeatAngle_S1
        End If
        If Double.IsInfinity(Out_MaxRollerSeatAngle_S2) Or Double.IsNaN(Out_MaxRollerSeatAngle_S2) = True Then
            objStruct.Struct_MaxRollerSeatAngle_S2 = 0
        Else
            objStruct.Struct_MaxRollerSeatAngle_S2 = Out_MaxRollerSeatAngle_S2
        End If
        If Double.IsInfinity(Out_MaxRollerSeatAngle_S3) Or Double.IsNaN(Out_MaxRollerSeatAngle_S3) = True Then
            objStruct.Struct_MaxRollerSeatAngle_S3 = 0
        Else
            objStruct.Struct_MaxRollerSeatAngle_S3 = Out_MaxRollerSeatAngle_S3
        End If
        If Double.IsInfinity(Out_MinRollerSeatAngle_S1) Or Double.IsNaN(Out_MinRollerSeatAngle_S1) = True Then
            objStruct.Struct_MinRollerSeatAngle_S1 = 0
        Else
            objStruct.Struct_MinRollerSeatAngle_S1 = Out_MinRollerSeatAngle_S1
        End If
        If Double.IsInfinity(Out_MinRollerSeatAngle_S2) Or Double.IsNaN(Out_MinRollerSeatAngle_S2) = True Then
            objStruct.Struct_MinRollerSeatAngle_S2 = 0
        Else
            objStruct.Struct_MinRollerSeatAngle_S2 = Out_MinRollerSeatAngle_S2
        End If
        If Double.IsInfinity(Out_MinRollerSeatAngle_S3) Or Double.IsNaN(Out_MinRollerSeatAngle_S3) = True Then
            objStruct.Struct_MinRollerSeatAngle_S3 = 0
        Else
            objStruct.Struct_MinRollerSeatAngle_S3 = Out_MinRollerSeatAngle_S3
        End If
        If Double.IsInfinity(Out_MaxToothFlankRadius_S1) Or Double.IsNaN(Out_MaxToothFlankRadius_S1) = True Then
            objStruct.Struct_MaxToothFlankRadius_S1 = 0
        Else
            objStruct.Struct_MaxToothFlankRadius_S1 = Out_MaxToothFlankRadius_S1
        End If
        If Double.IsInfinity(Out_MaxToothFlankRadius_S2) Or Double.IsNaN(Out_MaxToothFlankRadius_S2) = True Then
            objStruct.Struct_MaxToothFlankRadius_S2 = 0
        Else
            objStruct.Struct_MaxToothFlankRadius_S2 = Out_MaxToothFlankRadius_S2
        End If
        If Double.IsInfinity(Out_MaxToothFlankRadius_S3) Or Double.IsNaN(Out_MaxToothFlankRadius_S3) = True Then
            objStruct.Struct_MaxToothFlankRadius_S3 = 0
        Else
            objStruct.Struct_MaxToothFlankRadius_S3 = Out_MaxToothFlankRadius_S3
        End If
        If Double.IsInfinity(Out_MinToothFlankRadius_S1) Or Double.IsNaN(Out_MinToothFlankRadius_S1) = True Then
            objStruct.Struct_MinToothFlankRadius_S1 = 0
        Else
            objStruct.Struct_MinToothFlankRadius_S1 = Out_MinToothFlankRadius_S1
        End If
        If Double.IsInfinity(Out_MinToothFlankRadius_S2) Or Double.IsNaN(Out_MinToothFlankRadius_S2) = True Then
            objStruct.Struct_MinToothFlankRadius_S2 = 0
        Else
            objStruct.Struct_MinToothFlankRadius_S2 = Out_MinToothFlankRadius_S2
        End If
        If Double.IsInfinity(Out_MinToothFlankRadius_S3) Or Double.IsNaN(Out_MinToothFlankRadius_S3) = True Then
            objStruct.Struct_MinToothFlankRadius_S3 = 0
        Else
            objStruct.Struct_MinToothFlankRadius_S3 = Out_MinToothFlankRadius_S3
        End If
        If Double.IsInfinity(Out_MaxRollerSeatingRadius_S1) Or Double.IsNaN(Out_MaxRollerSeatingRadius_S1) = True Then
            objStruct.Struct_MaxRollerSeatingRadius_S1 = 0
        Else
            objStruct.Struct_MaxRollerSeatingRadius_S1 = Out_MaxRollerSeatingRadius_S1
        End If
        If Double.IsInfinity(Out_MaxRollerSeatingRadius_S2) Or Double.IsNaN(Out_MaxRollerSeatingRadius_S2) = True Then
            objStruct.Struct_MaxRollerSeatingRadius_S2 = 0
        Else
            objStruct.Struct_MaxRollerSeatingRadius_S2 = Out_MaxRollerSeatingRadius_S2
        End If
        If Double.IsInfinity(Out_MaxRollerSeatingRadius_S3) Or Double.IsNaN(Out_MaxRollerSeatingRadius_S3) = True Then
            objStruct.Struct_MaxRollerSeatingRadius_S3 = 0
        Else
            objStruct.Struct_MaxRollerSeatingRadius_S3 = Out_MaxRollerSeatingRadius_S3
        End If
        If Double.IsInfinity(Out_MinRollerSeatingRadius_S1) Or Double.IsNaN(Out_MinRollerSeatingRadius_S1) = True Then
            objStruct.Struct_MinRollerSeatingRadius_S1 = 0
        Else
            objStruct.Struct_MinRollerSeatingRadius_S1 = Out_MinRollerSeatingRadius_S1
        End If
        If Double.IsInfinity(Out_MinRollerSeatingRadius_S2) Or Double.IsNaN(Out_MinRollerSeatingRadius_S2) = True Then
            objStruct.Struct_MinRollerSeatingRadius_S2 = 0
        Else
            objStruct.Struct_MinRollerSeatingRadius_S2 = Out_MinRollerSeatingRadius_S2
        End If
        If Double.IsInfinity(Out_MinRollerSeatingRadius_S3) Or Double.IsNaN(Out_MinRollerSeatingRadius_S3) = True Then
            objStruct.Struct_MinRollerSeatingRadius_S3 = 0
        Else
            objStruct.Struct_MinRollerSeatingRadius_S3 = Out_MinRollerSeatingRadius_S3
        End If
        If Double.IsInfinity(Out_MinRootDiameter_S1) Or Double.IsNaN(Out_MinRootDiameter_S1) = True Then
            objStruct.Struct_MinRootDiameter_S1 = 0
        Else
            objStruct.Struct_MinRootDiameter_S1 = Out_MinRootDiameter_S1
        End If
        If Double.IsInfinity(Out_MinRootDiameter_S2) Or Double.IsNaN(Out_MinRootDiameter_S2) = True Then
            objStruct.Struct_MinRootDiameter_S2 = 0
        Else
            objStruct.Struct_MinRootDiameter_S2 = Out_MinRootDiameter_S2
        End If
        If Double.IsInfinity(Out_MinRootDiameter_S3) Or Double.IsNaN(Out_MinRootDiameter_S3) = True Then
            objStruct.Struct_MinRootDiameter_S3 = 0
        Else
            objStruct.Struct_MinRootDiameter_S3 = Out_MinRootDiameter_S3
        End If
        If Double.IsInfinity(Out_MaxShroudDiameter_S1) Or Double.IsNaN(Out_MaxShroudDiameter_S1) = True Then
            objStruct.Struct_ShroudDiameter_S1 = 0
        Else
            objStruct.Struct_ShroudDiameter_S1 = Out_MaxShroudDiameter_S1
        End If
        If Double.IsInfinity(Out_MaxShroudDiameter_S2) Or Double.IsNaN(Out_MaxShroudDiameter_S2) = True Then
            objStruct.Struct_ShroudDiameter_S2 = 0
        Else
            objStruct.Struct_ShroudDiameter_S2 = Out_MaxShroudDiameter_S2
        End If
        If Double.IsInfinity(Out_MaxShroudDiameter_S3) Or Double.IsNaN(Out_MaxShroudDiameter_S3) = True Then
            objStruct.Struct_ShroudDiameter_S3 = 0
        Else
            objStruct.Struct_ShroudDiameter_S3 = Out_MaxShroudDiameter_S3
        End If
        If Double.IsInfinity(Out_ToothWidth) Or Double.IsNaN(Out_ToothWidth) = True Then
            objStruct.Struct_ToothWidth = 0
        Else
            objStruct.Struct_ToothWidth = Out_ToothWidth
        End If
        If Double.IsInfinity(Out_TransversePitch) Or Double.IsNaN(Out_TransversePitch) = True Then
            objStruct.Struct_TransversePitch = 0
        Else
            objStruct.Struct_TransversePitch = Out_TransversePitch
        End If
        If Double.IsInfinity(Out_ToothSideRelief) Or Double.IsNaN(Out_ToothSideRelief) = True Then
            objStruct.Struct_ToothSideRelief = 0
        Else
            objStruct.Struct_ToothSideRelief = Out_ToothSideRelief
        End If
        If Double.IsInfinity(Out_WidthOverTeeth) Or Double.IsNaN(Out_WidthOverTeeth) = True Then
            objStruct.Struct_WidthOverTeeth = 0
        Else
            objStruct.Struct_WidthOverTeeth = Out_WidthOverTeeth
        End If
        If Double.IsInfinity(Out_ToothSideRadius) Or Double.IsNaN(Out_ToothSideRadius) = True Then
            objStruct.Struct_ToothSideRadius = 0
        Else
            objStruct.Struct_ToothSideRadius = Out_ToothSideRadius
        End If
        If Double.IsInfinity(Out_ChainPitch) Or Double.IsNaN(Out_ChainPitch) = True Then
            objStruct.Struct_ChainPitch = 0
        Else
            objStruct.Struct_ChainPitch = Out_ChainPitch
        End If
        If Double.IsInfinity(Out_RollerDiameter) Or Double.IsNaN(Out_RollerDiameter) = True Then
            objStruct.Struct_RollerDiameter = 0
        Else
            objStruct.Struct_RollerDiameter = Out_RollerDiameter
        End If
        If Double.IsInfinity(Out_WidthInnerPlate) Or Double.IsNaN(Out_WidthInnerPlate) = True Then
            objStruct.Struct_WidthInnerPlate = 0
        Else
            objStruct.Struct_WidthInnerPlate = Out_WidthInnerPlate
        End If
        If Double.IsInfinity(Out_BearingPinDiameter) Or Double.IsNaN(Out_BearingPinDiameter) = True Then
            objStruct.Struct_BearingPinDiameter = 0
        Else
            objStruct.Struct_BearingPinDiameter = Out_BearingPinDiameter
        End If
        If Double.IsInfinity(Out_BushBore) Or Double.IsNaN(Out_BushBore) = True Then
            objStruct.Struct_BushBore = 0
        Else
            objStruct.Struct_BushBore = Out_BushBore
        End If
        If Double.IsInfinity(Out_ChainPathDepth) Or Double.IsNaN(Out_ChainPathDepth) = True Then
            objStruct.Struct_ChainPathDepth = 0
        Else
            objStruct.Struct_ChainPathDepth = Out_ChainPathDepth
        End If
        If Double.IsInfinity(Out_InnerPlateDepth) Or Double.IsNaN(Out_InnerPlateDepth) = True Then
            objStruct.Struct_InnerPlateDepth = 0
        Else
            objStruct.Struct_InnerPlateDepth = Out_InnerPlateDepth
        End If
        If Double.IsInfinity(Out_WidthInnerLink) Or Double.IsNaN(Out_WidthInnerLink) = True Then
            objStruct.Struct_WidthInnerLink = 0
        Else
            objStruct.Struct_WidthInnerLink = Out_WidthInnerLink
        End If
        If Double.IsInfinity(Out_WidthOuterPlate) Or Double.IsNaN(Out_WidthOuterPlate) = True Then
            objStruct.Struct_WidthOuterPlate = 0
        Else
            objStruct.Struct_WidthOuterPlate = Out_WidthOuterPlate
        End If
        If Double.IsInfinity(Out_TrRatio_12) Or Double.IsNaN(Out_TrRatio_12) = True Then
            objStruct.Struct_TrRatio_12 = 0
        Else
            objStruct.Struct_TrRatio_12 = Out_TrRatio_12
        End If
        If Double.IsInfinity(Out_TrRatio_13) Or Double.IsNaN(Out_TrRatio_13) = True Then
            objStruct.Struct_TrRatio_13 = 0
        Else
            objStruct.Struct_TrRatio_13 = Out_TrRatio_13
        End If
        If Double.IsInfinity(Out_CenterDistance_12) Or Double.IsNaN(Out_CenterDistance_12) = True Then
            objStruct.Struct_CenterDistance_12 = 0
        Else
            objStruct.Struct_CenterDistance_12 = Out_CenterDistance_12
        End If
        If Double.IsInfinity(Out_CenterDistance_13) Or Double.IsNaN(Out_CenterDistance_13) = True Then
            objStruct.Struct_CenterDistance_13 = 0
        Else
            objStruct.Struct_CenterDistance_13 = Out_CenterDistance_13
        End If
        If Double.IsInfinity(Out_CenterDistance_23) Or Double.IsNaN(Out_CenterDistance_23) = True Then
            objStruct.Struct_CenterDistance_23 = 0
        Else
            objStruct.Struct_CenterDistance_23 = Out_CenterDistance_23
        End If
        If Double.IsInfinity(Out_CD12Corrected) Or Double.IsNaN(Out_CD12Corrected) = True Then
            objStruct.Struct_CD12Corrected = 0
        Else
            objStruct.Struct_CD12Corrected = Out_CD12Corrected
        End If
        If Double.IsInfinity(Out_CD13Corrected) Or Double.IsNaN(Out_CD13Corrected) = True Then
            objStruct.Struct_CD13Corrected = 0
        Else
            objStruct.Struct_CD13Corrected = Out_CD13Corrected
        End If
        If Double.IsInfinity(Out_CD23Corrected) Or Double.IsNaN(Out_CD23Corrected) = True Then
            objStruct.Struct_CD23Corrected = 0
        Else
            objStruct.Struct_CD23Corrected = Out_CD23Corrected
        End If
        If Double.IsInfinity(Out_InputPower) Or Double.IsNaN(Out_InputPower) = True Then
            objStruct.Struct_InputPower = 0
        Else
            objStruct.Struct_InputPower = Out_InputPower
        End If
        If Double.IsInfinity(Out_DesignPower) Or Double.IsNaN(Out_DesignPower) = True Then
            objStruct.Struct_DesignPower = 0
        Else
            objStruct.Struct_DesignPower = Out_DesignPower
        End If
        If Double.IsInfinity(Out_CalCorrectedPower) Or Double.IsNaN(Out_CalCorrectedPower) = True Then
            objStruct.Struct_CalCorrectedPower = 0
        Else
            objStruct.Struct_CalCorrectedPower = Out_CalCorrectedPower
        End If
        If Double.IsInfinity(Out_NoOfChainStrands) Or Double.IsNaN(Out_NoOfChainStrands) = True Then
            objStruct.Struct_NoOfChainStrands = 0
        Else
            objStruct.Struct_NoOfChainStrands = Out_NoOfChainStrands
        End If
        If Double.IsInfinity(Out_NoOfChainLinks) Or Double.IsNaN(Out_NoOfChainLinks) = True Then
            objStruct.Struct_NoOfChainLinks = 0
        Else
            objStruct.Struct_NoOfChainLinks = Out_NoOfChainLinks
        End If
        If Double.IsInfinity(Out_ChainLength) Or Double.IsNaN(Out_ChainLength) = True Then
            objStruct.Struct_ChainLength = 0
        Else
            objStruct.Struct_ChainLength = Out_ChainLength
        End If
        If Double.IsInfinity(Out_TractiveForce) Or Double.IsNaN(Out_TractiveForce) = True Then
            objStruct.Struct_TractiveForce = 0
        Else
            objStruct.Struct_TractiveForce = Out_TractiveForce
        End If
        If Double.IsInfinity(Out_CentrifugalForce) Or Double.IsNaN(Out_CentrifugalForce) = True Then
            objStruct.Struct_CentrifugalForce = 0
        Else
            objStruct.Struct_CentrifugalForce = Out_CentrifugalForce
        End If
        If Double.IsInfinity(Out_TotalTensileForce) Or Double.IsNaN(Out_TotalTensileForce) = True Then
            objStruct.Struct_TotalTensileForce = 0
        Else
            objStruct.Struct_TotalTensileForce = Out_TotalTensileForce
        End If
        If Double.IsInfinity(Out_circumferetialVelocity) Or Double.IsNaN(Out_circumferetialVelocity) = True Then
            objStruct.Struct_circumferetialVelocity = 0
        Else
            objStruct.Struct_circumferetialVelocity = Out_circumferetialVelocity
        End If
        If Double.IsInfinity(Out_StaticCoefficient) Or Double.IsNaN(Out_StaticCoefficient) = True Then
            objStruct.Struct_StaticCoefficient = 0
        Else
            objStruct.Struct_StaticCoefficient = Out_StaticCoefficient
        End If
        If Double.IsInfinity(Out_DynamicCoefficient) Or Double.IsNaN(Out_DynamicCoefficient) = True Then
            objStruct.Struct_DynamicCoefficient = 0
        Else
            objStruct.Struct_DynamicCoefficient = Out_DynamicCoefficient
        End If
        If Double.IsInfinity(Out_CalJointPressure) Or Double.IsNaN(Out_CalJointPressure) = True Then
            objStruct.Struct_CalJointPressure = 0
        Else
            objStruct.Struct_CalJointPressure = Out_CalJointPressure
        End If
        If Double.IsInfinity(Out_AllowJointPressure) Or Double.IsNaN(Out_AllowJointPressure) = True Then
            objStruct.Struct_AllowJointPressure = 0
        Else
            objStruct.Struct_AllowJointPressure = Out_AllowJointPressure
        End If
        If Double.IsInfinity(Out_ToothCorrectionFactor) Or Double.IsNaN(Out_ToothCorrectionFactor) = True Then
            objStruct.Struct_ToothCorrectionFactor = 0
        Else
            objStruct.Struct_ToothCorrectionFactor = Out_ToothCorrectionFactor
        End If
        If Double.IsInfinity(Out_MultipleStrandFactor) Or Double.IsNaN(Out_MultipleStrandFactor) = True Then
            objStruct.Struct_MultipleStrandFactor = 0
        Else
            objStruct.Struct_MultipleStrandFactor = Out_MultipleStrandFactor
        End If
        If Double.IsInfinity(Out_StrengthCheck) Or Double.IsNaN(Out_StrengthCheck) = True Then
            objStruct.Struct_StrengthCheck = False
        Else
            objStruct.Struct_StrengthCheck = Out_StrengthCheck
        End If
        If Double.IsInfinity(Out_CalChainLife) Or Double.IsNaN(Out_CalChainLife) = True Then
            objStruct.Struct_CalChainLife = 0
        Else
            objStruct.Struct_CalChainLife = Out_CalChainLife
        End If
        If Double.IsInfinity(Out_PinsPlateLife) Or Double.IsNaN(Out_PinsPlateLife) = True Then
            objStruct.Struct_PinsPlateLife = 0
        Else
            objStruct.Struct_PinsPlateLife = Out_PinsPlateLife
        End If
        If Double.IsInfinity(Out_RollersBushLife) Or Double.IsNaN(Out_RollersBushLife) = True Then
            objStruct.Struct_RollersBushLife = 0
        Else
            objStruct.Struct_RollersBushLife = Out_RollersBushLife
        End If
        ' The root diameter (pitch diameter minus roller diameter) is the largest hub that fits.
        ' For example, pitch diameter 77.16 and roller diameter 8.51 give 68.65, so a hub of 70
        ' raises code 13. The limit is taken from the sanitized struct values, so a NaN diameter
        ' counts as 0 and any positive hub then fails.
        Mounting_HD(0) = objStruct.Struct_PitchDiameter_S1 - objStruct.Struct_RollerDiameter
        Mounting_HD(1) = objStruct.Struct_PitchDiameter_S2 - objStruct.Struct_RollerDiameter
        Mounting_HD(2) = objStruct.Struct_PitchDiameter_S3 - objStruct.Struct_RollerDiameter
        ' Every sprocket whose hub is too large adds its own code, so two failures give "13##14##"
        ' after the codes raised earlier.
        If gNoOfSprockets = 2 Then
            If gMountingHD_1 > Mounting_HD(0) Then
                objStruct.IsGeometryFailed = True
                FailureNumber = 13
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If gMountingHD_2 > Mounting_HD(1) Then
                objStruct.IsGeometryFailed = True
                FailureNumber = 14
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            ' Runs only when every hub fits. Any zero or negative tooth count, diameter, seat
            ' angle, tooth width, pitch or flank radius marks the geometry as failed without
            ' adding a code. These tests read the raw Out_ fields, and a NaN compares false, so
            ' NaN does not trip them. Out_ToothWidth stays 0 for more than three strands, so such
            ' drives always land here.
            If objStruct.IsGeometryFailed = False Then
                If (Out_NoOfTeeth_S1 <= 0 Or Out_NoOfTeeth_S2 <= 0 Or Out_MaxTipDiameter_S1 <= 0 Or Out_MaxTipDiameter_S2 <= 0 Or Out_PitchDiameter_S1 <= 0 Or Out_PitchDiameter_S2 <= 0 Or Out_RollerDiameter <= 0 _
                    Or Out_MaxShroudDiameter_S1 <= 0 Or Out_MaxShroudDiameter_S2 <= 0 Or gMountingHD_1 <= 0 Or gMountingHD_2 <= 0 Or Out_MaxRollerSeatAngle_S1 <= 0 Or Out_MaxRollerSeatAngle_S2 <= 0 _
                    Or Out_ToothWidth <= 0 Or Out_WidthOverTeeth <= 0 Or Out_ChainPitch <= 0 Or Out_MaxToothFlankRadius_S1 <= 0 Or Out_MaxToothFlankRadius_S2 <= 0) Then
                    objStruct.IsGeometryFailed = True
                End If
                ' A multi-strand chain needs a transverse pitch from the chain table, and a zero
                ' value from the row fails the geometry.
                If Out_NoOfChainStrands > 1 And Out_TransversePitch = 0 Then
                    objStruct.IsGeometryFailed = True
                End If
            End If
        ElseIf gNoOfSprockets = 3 Then
            ' The three-sprocket checks add code 15 for sprocket 3 and extend the positivity test
            ' to its tooth count, diameters, seat angle and flank radius.
            If gMountingHD_1 > Mounting_HD(0) Then
                objStruct.IsGeometryFailed = True
                FailureNumber = 13
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If gMountingHD_2 > Mounting_HD(1) Then
                objStruct.IsGeometryFailed = True
                FailureNumber = 14
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If gMountingHD_3 > Mounting_HD(2) Then
                objStruct.IsGeometryFailed = True
                FailureNumber = 15
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If objStruct.IsGeometryFailed = False Then
                If (Out_NoOfTeeth_S1 <= 0 Or Out_NoOfTeeth_S2 <= 0 Or Out_NoOfTeeth_S3 <= 0 Or Out_MaxTipDiameter_S1 <= 0 Or Out_MaxTipDiameter_S2 <= 0 Or Out_MaxTipDiameter_S3 <= 0 Or Out_PitchDiameter_S1 <= 0 _
                    Or Out_PitchDiameter_S2 <= 0 Or Out_PitchDiameter_S3 <= 0 Or Out_RollerDiameter <= 0 Or Out_MaxShroudDiameter_S1 <= 0 Or Out_MaxShroudDiameter_S2 <= 0 Or Out_MaxShroudDiameter_S3 <= 0 _
                    Or gMountingHD_1 <= 0 Or gMountingHD_2 <= 0 Or Out_MaxRollerSeatAngle_S1 <= 0 Or Out_MaxRollerSeatAngle_S2 <= 0 Or Out_MaxRollerSeatAngle_S3 <= 0 Or Out_ToothWidth <= 0 Or Out_WidthOverTeeth <= 0 _
                    Or Out_ChainPitch <= 0 Or Out_MaxToothFlankRadius_S1 <= 0 Or Out_MaxToothFlankRadius_S2 <= 0 Or Out_MaxToothFlankRadius_S3 <= 0) Then
                    objStruct.IsGeometryFailed = True
                End If
                If Out_NoOfChainStrands > 1 And Out_TransversePitch = 0 Then
                    objStruct.IsGeometryFailed = True
                End If
            End If
        End If
        ' FailureString holds the codes from the whole run: the prep routines' checks first, then
        ' codes 13 to 15 from the checks above.
        objStruct.Struct_FailureString = FailureString
        GetOutputsAll = objStruct
    End Function
#Region "PrepChains_CD_2"
    ''' <summary>
    ''' Two-sprocket calculation. After the reset and the chain lookup, it derives the second
    ''' sprocket and the center distance or link count for one of four modes. The mode is distances
    ''' known (DCriteriaFlag 0) or links known (1), combined with second tooth count known
    ''' (DMethodFlag 0) or ratio known (1). It then fills the profile dimensions, arc of contact,
    ''' speeds, torques and forces, and calls the rating and load checks for the chosen standard.
    ''' The chain parameters must be read before any geometry, because every formula uses
    ''' Out_ChainPitch and Out_RollerDiameter.
    ''' </summary>
    Function prepChains_CD_2(ByVal StdChoosen As Int16, ByVal cDCriteriaFlag As Int16, ByVal cDMethodFlag As Int16, ByVal cLoadFlag As Int16, ByVal cNoOfChainLinksFlag As Int16, ByVal cPower As Double, ByVal cTorque As Double, ByVal cSpeed As Double, ByVal cEfficiency As Double, ByVal cServiceFactor As Double, ByVal cApplicationFactor As Double, _
                             ByVal cChainTypeID As Int16, ByVal cChainNumberID As Int16, ByVal cNoOfTeeth_S1 As Double, ByVal cTrRatio12 As Double, ByVal cNoOfStrands As Int16, _
                             ByVal cCenterDistance12 As Double)
        Dim tempcpower As Double
        Dim R, corr_ratio As Double
        Dim c, d As Double
        Dim Loop_j As Int32
        Dim ratio As Double
        Dim Rnd As Integer
        ' Must come before the strand check below, which is the first step that can append a code.
        ClearAllVariables()
        ' Multi-strand chains are refused with code 12 for certain chain numbers in each standard,
        ' and the ISO and JIS checks apply only to chain type 0. The numbers tested are the
        ' shifted IDs from Calculate. The check only records the code, and the calculation still
        ' runs to the end.
        If StdChoosen = 1 Then
            If cNoOfStrands > 1 Then
                Select Case cChainNumberID
                    Case 1 To 3
                        FailureNumber = 12
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                End Select
            End If
        ElseIf StdChoosen = 2 Then
            If cNoOfStrands > 1 And cChainTypeID = 0 Then
                Select Case cChainNumberID
                    Case 1, 2, 4, 5, 6, 7
                        FailureNumber = 12
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                End Select
            End If
        ElseIf StdChoosen = 3 Then
            If cNoOfStrands > 1 Then
                Select Case cChainNumberID
                    Case 1, 2, 5, 6, 7, 8, 9
                        FailureNumber = 12
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                End Select
            End If
        ElseIf StdChoosen = 4 Then
            If cNoOfStrands > 1 And cChainTypeID = 0 Then
                Select Case cChainNumberID
                    Case 1, 2, 4, 5, 6, 7
                        FailureNumber = 12
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                End Select
            End If
        End If
        ' Completes the load triple with T = 60000·P/(2πn), the relation between kW, rpm and N·m.
        ' For example, 5 kW at 1000 rpm gives 47.75. Flag 1 derives power from torque and speed,
        ' and flag 2 derives speed from power and torque. Design power is input power times the
        ' service factor, and it is what the rating check compares against.
        If cLoadFlag = 0 Then
            Out_InputPower = cPower
            cTorque = cPower * 60000 / (2 * PI * cSpeed)
            Out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 1 Then
            cPower = 2 * PI * cSpeed * cTorque / 60000
            Out_InputPower = cPower
            Out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 2 Then
            Out_InputPower = cPower
            cSpeed = cPower * 60000 / (2 * PI * cTorque)
            Out_DesignPower = Val(cPower * cServiceFactor)
        End If
        ' Stored before the chain read; GetOutputsAll uses it for the transverse-pitch check.
        Out_NoOfChainStrands = cNoOfStrands
        ' Reads the pitch, roller, plate and pin dimensions, plus the weight and tensile force for
        ' the strand count, into module fields that the geometry below depends on. A standard
        ' number outside 1 to 4 reads nothing, which leaves the pitch at 0.
        If StdChoosen = 1 Then
            ANSI_ChainParameters(StdChoosen, cChainTypeID, cChainNumberID, cNoOfStrands)
        ElseIf StdChoosen = 2 Then
            ISO_ChainParameters(StdChoosen, cChainTypeID, cChainNumberID, cNoOfStrands)
        ElseIf StdChoosen = 3 Then
            DIN_ChainParameters(StdChoosen, cChainTypeID, cChainNumberID, cNoOfStrands)
        ElseIf StdChoosen = 4 Then
            JIS_ChainParameters(StdChoosen, cChainTypeID, cChainNumberID, cNoOfStrands)
        End If

        'calculations for the Center distance 1-2 as known parameter
        If (cDCriteriaFlag = 0 And cDMethodFlag = 0) Then
            ' In this mode (DMethodFlag 0), cTrRatio12 carries the second sprocket's tooth count.
            Out_NoOfTeeth_S1 = cNoOfTeeth_S1
            Out_NoOfTeeth_S2 = cTrRatio12
            ' The pitch diameter is d = p / sin(180°/z). For example, p 12.7 gives 77.16 with z 19
            ' and 153.79 with z 38. The ratio then comes from the diameters (1.993 here), not from
            ' the tooth counts.
            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S1 * (PI / 180))
            Out_PitchDiameter_S2 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S2 * (PI / 180))
            Out_CenterDistance_12 = cCenterDistance12
            Out_TrRatio_12 = Out_PitchDiameter_S2 / Out_PitchDiameter_S1
            ' The largest tip diameter is d + 1.25p − d1 and the smallest is d + p(1 − 1.6/z) −
            ' d1, where d1 is the roller diameter. For d 77.16, p 12.7, d1 8.51 and z 19, these
            ' are 84.53 and 80.28. The largest tip diameter feeds the minimum center distance.
            Out_MaxTipDiameter_S1 = Out_PitchDiameter_S1 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S2 = Out_PitchDiameter_S2 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MinTipDiameter_S1 = Out_PitchDiameter_S1 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S1) - Out_RollerDiameter
            Out_MinTipDiameter_S2 = Out_PitchDiameter_S2 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S2) - Out_RollerDiameter

            ' Raises code 1 when the given distance is below the minimum allowed for this ratio
            ' and these tip diameters. The calculation continues with the given distance.
            MinCD_12 = MinimumCD_2(StdChoosen, Out_TrRatio_12, Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2)
            If Val(MinCD_12) > Val(cCenterDistance12) Then
                FailureNumber = 1
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            ' Link count for the given distance: 2a/p + (z1 + z2)/2 + p(z2 − z1)²/(4π²a). For a
            ' 500, p 12.7 and z 19 and 38, this is 78.74 + 28.5 + 0.23 = 107.47, which is
            ' formatted to 107.
            Out_NoOfChainLinks = 2 * Out_CenterDistance_12 / Out_ChainPitch + (cNoOfTeeth_S1 + cTrRatio12) / 2 + Out_ChainPitch * (cTrRatio12 - cNoOfTeeth_S1) ^ 2 / (4 * PI ^ 2 * Out_CenterDistance_12)
            Out_NoOfChainLinks = regionalObj.FormatNumber(Out_NoOfChainLinks, "0")
            ' Flag 1 asks for an even link count. DivRem leaves the remainder in Rnd, and an odd
            ' count is raised by one, for example 107 to 108.
            If (cNoOfChainLinksFlag = 1) Then
                Math.DivRem(CInt(Out_NoOfChainLinks), 2, Rnd)
                If Rnd = 1 Then
                    Out_NoOfChainLinks = Out_NoOfChainLinks + 1
                ElseIf Rnd = "0" Then
                    Out_NoOfChainLinks = Out_NoOfChainLinks
                End If
            End If

            ' Center distance that fits the whole link count X: a = p/4 · (X − c + √((X − c)² −
            ' 8((z2 − z1)/(2π))²)), where c is the mean tooth count. Continuing the example, X 108
            ' and c 28.5 give 503.4, slightly more than the 500 given because a link was added. A
            ' negative value under the root gives NaN, which GetOutputsAll reports as 0.
            c = (cNoOfTeeth_S1 + cTrRatio12) / 2
            d = ((Out_NoOfChainLinks - c) ^ 2 - 8 * ((cTrRatio12 - cNoOfTeeth_S1) / (2 * PI)) ^ 2) ^ 0.5
            Out_CD12Corrected = (Out_ChainPitch / 4) * (Out_NoOfChainLinks - c + d)
            'calculations for the number of links known parameter
        ElseIf (cDCriteriaFlag = 1 And cDMethodFlag = 0) Then
            ' cCenterDistance12 carries the link count in this mode, and cTrRatio12 carries the
            ' second tooth count. The even-link flag is not applied; the given count is used as it
            ' is.
            Out_NoOfTeeth_S1 = cNoOfTeeth_S1
            Out_NoOfTeeth_S2 = cTrRatio12
            Out_NoOfChainLinks = cCenterDistance12
            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S1 * (PI / 180))
            Out_PitchDiameter_S2 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S2 * (PI / 180))
            Out_TrRatio_12 = Out_PitchDiameter_S2 / Out_PitchDiameter_S1
            Out_MaxTipDiameter_S1 = Out_PitchDiameter_S1 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S2 = Out_PitchDiameter_S2 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MinTipDiameter_S1 = Out_PitchDiameter_S1 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S1) - Out_RollerDiameter
            Out_MinTipDiameter_S2 = Out_PitchDiameter_S2 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S2) - Out_RollerDiameter
            MinCD_12 = MinimumCD_2(StdChoosen, Out_TrRatio_12, Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2)

            ' The search for a distance that uses up the given links starts at the minimum allowed
            ' distance.
            Out_CenterDistance_12 = MinCD_12

            ' Links needed at the minimum distance. If the given count is smaller, code 11 is
            ' raised and the distance stays at the minimum. If it is larger, the loop steps the
            ' distance by 0.1 from the minimum and stops one step past the first distance whose
            ' predicted count exceeds the given one. Each step adds about 0.2/p links, roughly
            ' 0.016 for p 12.7, so one extra link takes about 64 steps. When the counts are equal,
            ' neither branch runs and Out_CD12Corrected stays 0.
            R_Exp = 2 * Out_CenterDistance_12 / Out_ChainPitch + (cNoOfTeeth_S1 + cTrRatio12) / 2 + Out_ChainPitch * (cTrRatio12 - cNoOfTeeth_S1) ^ 2 / (4 * PI ^ 2 * Out_CenterDistance_12)
            L_Exp = cCenterDistance12
            If L_Exp < R_Exp Then
                FailureNumber = 11
                FailureString = FailureString + CStr(FailureNumber) + "##"
            ElseIf L_Exp > R_Exp Then
                Out_CD12Corrected = MinCD_12
                While L_Exp >= R_Exp
                    R_Exp = 2 * Out_CD12Corrected / Out_ChainPitch + (cNoOfTeeth_S1 + cTrRatio12) / 2 + Out_ChainPitch * (cTrRatio12 - cNoOfTeeth_S1) ^ 2 / (4 * PI ^ 2 * Out_CD12Corrected)
                    Out_CD12Corrected = Out_CD12Corrected + 0.1
                End While
                Out_CenterDistance_12 = Out_CD12Corrected
            End If

            'calculations for the Transmission ratio 1-2 as known parameter
        ElseIf (cDCriteriaFlag = 0 And cDMethodFlag = 1) Then
            ' Ratio known: the second pitch diameter is d1 times the ratio, while the second tooth
            ' count is z1 times the ratio formatted to a whole number. For example, z1 19 and
            ' ratio 2.1 give 39.9, formatted to 40, while the diameter keeps the exact ratio.
            Out_NoOfTeeth_S1 = cNoOfTeeth_S1
            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S1 * (PI / 180))
            Out_PitchDiameter_S2 = Val(Out_PitchDiameter_S1 * cTrRatio12)
            Out_TrRatio_12 = cTrRatio12
            Out_NoOfTeeth_S2 = cNoOfTeeth_S1 * Out_TrRatio_12
            Out_NoOfTeeth_S2 = regionalObj.FormatNumber(Out_NoOfTeeth_S2, "0")
            Out_CenterDistance_12 = cCenterDistance12
            Out_MaxTipDiameter_S1 = Out_PitchDiameter_S1 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S2 = Out_PitchDiameter_S2 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MinTipDiameter_S1 = Out_PitchDiameter_S1 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S1) - Out_RollerDiameter
            Out_MinTipDiameter_S2 = Out_PitchDiameter_S2 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S2) - Out_RollerDiameter
            MinCD_12 = MinimumCD_2(StdChoosen, Out_TrRatio_12, Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2)

            If Val(MinCD_12) > Val(cCenterDistance12) Then
                FailureNumber = 1
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            ' Same link formula as the distances-known mode, with the formatted second tooth count
            ' in place of cTrRatio12.
            Out_NoOfChainLinks = 2 * Out_CenterDistance_12 / Out_ChainPitch + (cNoOfTeeth_S1 + Out_NoOfTeeth_S2) / 2 + Out_ChainPitch * (Out_NoOfTeeth_S2 - cNoOfTeeth_S1) ^ 2 / (4 * PI ^ 2 * Out_CenterDistance_12)
            Out_NoOfChainLinks = regionalObj.FormatNumber(Out_NoOfChainLinks, "0")
            If (cNoOfChainLinksFlag = 1) Then
                Math.DivRem(CInt(Out_NoOfChainLinks), 2, Rnd)
                If Rnd = 1 Then
                    Out_NoOfChainLinks = Out_NoOfChainLinks + 1
                ElseIf Rnd = "0" Then
                    Out_NoOfChainLinks = Out_NoOfChainLinks
                End If
            End If
            ' Corrected distance for the whole (or even) link count, using the formatted second
            ' tooth count.
            c = (cNoOfTeeth_S1 + Out_NoOfTeeth_S2) / 2
            d = ((Out_NoOfChainLinks - c) ^ 2 - 8 * ((Out_NoOfTeeth_S2 - cNoOfTeeth_S1) / (2 * PI)) ^ 2) ^ 0.5
            Out_CD12Corrected = (Out_ChainPitch / 4) * (Out_NoOfChainLinks - c + d)
            'calculations for the transmission ratio and no of links as known parameter
        ElseIf (cDCriteriaFlag = 1 And cDMethodFlag = 1) Then
            ' Combines the two previous modes: the second sprocket comes from the ratio, and the
            ' link count comes from cCenterDistance12.
            Out_NoOfTeeth_S1 = cNoOfTeeth_S1
            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S1 * (PI / 180))
            Out_PitchDiameter_S2 = Val(Out_PitchDiameter_S1 * cTrRatio12)
            Out_TrRatio_12 = cTrRatio12
            Out_NoOfTeeth_S2 = cNoOfTeeth_S1 * Out_TrRatio_12
            Out_NoOfChainLinks = cCenterDistance12
            Out_NoOfTeeth_S2 = regionalObj.FormatNumber(Out_NoOfTeeth_S2, "0")
            Out_MaxTipDiameter_S1 = Out_PitchDiameter_S1 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S2 = Out_PitchDiameter_S2 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MinTipDiameter_S1 = Out_PitchDiameter_S1 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S1) - Out_RollerDiameter
            Out_MinTipDiameter_S2 = Out_PitchDiameter_S2 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S2) - Out_RollerDiameter
            MinCD_12 = MinimumCD_2(StdChoosen, Out_TrRatio_12, Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2)

            Out_CenterDistance_12 = MinCD_12

            ' Same stepping search as the links-known mode above, with the formatted second tooth
            ' count.
            R_Exp = 2 * Out_CenterDistance_12 / Out_ChainPitch + (cNoOfTeeth_S1 + Out_NoOfTeeth_S2) / 2 + Out_ChainPitch * (Out_NoOfTeeth_S2 - cNoOfTeeth_S1) ^ 2 / (4 * PI ^ 2 * Out_CenterDistance_12)
            L_Exp = cCenterDistance12
            Out_ChainLength = L_Exp * Out_ChainPitch
            If L_Exp < R_Exp Then
                FailureNumber = 11
                FailureString = FailureString + CStr(FailureNumber) + "##"
            ElseIf L_Exp > R_Exp Then
                Out_CD12Corrected = MinCD_12
                While L_Exp >= R_Exp
                    R_Exp = 2 * Out_CD12Corrected / Out_ChainPitch + (cNoOfTeeth_S1 + Out_NoOfTeeth_S2) / 2 + Out_ChainPitch * (Out_NoOfTeeth_S2 - cNoOfTeeth_S1) ^ 2 / (4 * PI ^ 2 * Out_CD12Corrected)
                    Out_CD12Corrected = Out_CD12Corrected + 0.1
                End While
                Out_CenterDistance_12 = Out_CD12Corrected
            End If
        End If
        '------Common calculations for all the criteria---------
        Out_ChainLength = Out_NoOfChainLinks * Out_ChainPitch
        ' Roller seat angle limits are 140 − 90/z and 120 − 90/z degrees; z 19 gives 135.26 and
        ' 115.26.
        Out_MaxRollerSeatAngle_S1 = 140 - 90 / cNoOfTeeth_S1
        Out_MinRollerSeatAngle_S1 = 120 - 90 / cNoOfTeeth_S1
        Out_MaxRollerSeatAngle_S2 = 140 - 90 / Out_NoOfTeeth_S2
        Out_MinRollerSeatAngle_S2 = 120 - 90 / Out_NoOfTeeth_S2
        ' Tooth flank radius limits are 0.12·d1(z + 2) and 0.008·d1(z² + 180). For d1 8.51 and z
        ' 19, these are 21.45 and 36.83.
        Out_MinToothFlankRadius_S1 = 0.12 * Out_RollerDiameter * (cNoOfTeeth_S1 + 2)
        Out_MaxToothFlankRadius_S1 = 0.008 * Out_RollerDiameter * (cNoOfTeeth_S1 ^ 2 + 180)
        Out_MinToothFlankRadius_S2 = 0.12 * Out_RollerDiameter * (Out_NoOfTeeth_S2 + 2)
        Out_MaxToothFlankRadius_S2 = 0.008 * Out_RollerDiameter * (Out_NoOfTeeth_S2 ^ 2 + 180)
        ' The root diameter is the pitch diameter minus the roller diameter; GetOutputsAll uses
        ' the same difference as the hub limit.
        Out_MinRootDiameter_S1 = Out_PitchDiameter_S1 - Out_RollerDiameter
        Out_MinRootDiameter_S2 = Out_PitchDiameter_S2 - Out_RollerDiameter

        ' The maximum shroud diameter is p·cot(180°/z) minus a plate-depth term. Chain numbers 1
        ' and 2 subtract 1.05·h + 1.4, and the others subtract 1.04·h + 0.76, where h is the inner
        ' plate depth. Tooth side relief is 0.06p or 0.13p depending on the chain number, and
        ' which numbers get 0.06 differs by standard.
        If StdChoosen = 1 Then
            If cChainNumberID = 1 Or cChainNumberID = 2 Then
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
            Else
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
            End If
            If cChainNumberID = 3 Then
                Out_ToothSideRelief = 0.06 * Out_ChainPitch
            Else
                Out_ToothSideRelief = 0.13 * Out_ChainPitch
            End If
        ElseIf (StdChoosen = 2 Or StdChoosen = 4) Then 'ISO,JIS
            ' For chain type 0, ISO and JIS use the same number split as the other standards;
            ' every other type uses the 1.04·h form.
            If cChainTypeID = 0 Then
                If cChainNumberID = 1 Or cChainNumberID = 2 Then
                    Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                    Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                Else
                    Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                    Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                End If
            Else 'for ISO B type and JIS B type
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
            End If
            ' The relief choice here depends only on the chain number, whatever the chain type.
            If cChainNumberID = 4 Or cChainNumberID = 5 Or cChainNumberID = 6 Or cChainNumberID = 7 Then
                Out_ToothSideRelief = 0.06 * Out_ChainPitch
            Else
                Out_ToothSideRelief = 0.13 * Out_ChainPitch
            End If
        ElseIf StdChoosen = 3 Then   ' DIN
            If cChainNumberID = 1 Or cChainNumberID = 2 Then
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
            Else
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
            End If
            If cChainNumberID = 5 Or cChainNumberID = 6 Or cChainNumberID = 7 Or cChainNumberID = 8 Or cChainNumberID = 9 Then
                Out_ToothSideRelief = 0.06 * Out_ChainPitch
            Else
                Out_ToothSideRelief = 0.13 * Out_ChainPitch
            End If
        End If
        ' Tooth width is a fraction of the inner plate width, set by pitch band and strand count.
        ' Up to 12.7 pitch the fractions are 0.93, 0.91 and 0.89 for one to three strands; above
        ' it they are 0.95, 0.93 and 0.91. More than three strands leaves the width at 0, which
        ' GetOutputsAll treats as a geometry failure.
        If Out_ChainPitch <= 12.7 Then
            If cNoOfStrands = 1 Then
                Out_ToothWidth = 0.93 * Out_WidthInnerPlate
            ElseIf cNoOfStrands = 2 Then
                Out_ToothWidth = 0.91 * Out_WidthInnerPlate
            ElseIf cNoOfStrands = 3 Then
                Out_ToothWidth = 0.89 * Out_WidthInnerPlate
            End If
        ElseIf Out_ChainPitch > 12.7 Then
            If cNoOfStrands = 1 Then
                Out_ToothWidth = 0.95 * Out_WidthInnerPlate
            ElseIf cNoOfStrands = 2 Then
                Out_ToothWidth = 0.93 * Out_WidthInnerPlate
            ElseIf cNoOfStrands = 3 Then
                Out_ToothWidth = 0.91 * Out_WidthInnerPlate
            End If
        End If
        ' Roller seating radius limits are 0.505·d1 and 0.505·d1 + 0.069·d1^(1/3). For d1 8.51
        ' these are 4.30 and 4.44, the same for both sprockets.
        Out_MaxRollerSeatingRadius_S1 = 0.505 * Out_RollerDiameter + 0.069 * (Out_RollerDiameter ^ 0.3333333333333333)
        Out_MinRollerSeatingRadius_S1 = 0.505 * Out_RollerDiameter
        Out_MaxRollerSeatingRadius_S2 = 0.505 * Out_RollerDiameter + 0.069 * (Out_RollerDiameter ^ 0.3333333333333333)
        Out_MinRollerSeatingRadius_S2 = 0.505 * Out_RollerDiameter

        ' Width over teeth adds one transverse pitch per extra strand. For example, two strands
        ' with transverse pitch 13.92 and tooth width 7.05 give 20.97.
        Out_WidthOverTeeth = (cNoOfStrands - 1) * Out_TransversePitch + Out_ToothWidth
        Out_ToothSideRadius = Out_ChainPitch
        ' A zero center distance would divide by zero in X, so both arcs are set to 0 instead.
        If Out_CenterDistance_12 <> 0 Then
            If (Out_PitchDiameter_S2 >= Out_PitchDiameter_S1) Then
                X = (Out_PitchDiameter_S2 - Out_PitchDiameter_S1) / (2 * Out_CenterDistance_12)
            Else
                X = (Out_PitchDiameter_S1 - Out_PitchDiameter_S2) / (2 * Out_CenterDistance_12)
            End If

            ' atan(-X/√(1 - X²)) + π/2 is arccos X, and X must stay below 1 for the root. The
            ' smaller sprocket gets 2·arccos X ≤ 180° and the larger one the remainder. The arc
            ' is formatted to whole degrees first, so the pair always adds to 360°. For example
            ' d1 = 77.16, d2 = 153.79 and a = 500 give X = 0.0766, hence 171° and 189°.
            If (X < 1) Then
                Out_ArcOfContact_S1 = 2 * ((Math.Atan(-X / Math.Sqrt(-X * X + 1)) + 2 * Math.Atan(1)) * (180 / PI))
                Out_ArcOfContact_S1 = regionalObj.FormatNumber(Out_ArcOfContact_S1, "0")
                Out_ArcOfContact_S2 = 360 - Out_ArcOfContact_S1
                If Out_PitchDiameter_S1 > Out_PitchDiameter_S2 Then
                    Out_ArcOfContact_S2 = Out_ArcOfContact_S1
                    Out_ArcOfContact_S1 = 360 - Out_ArcOfContact_S2
                End If
            Else
                Out_ArcOfContact_S1 = 0
                Out_ArcOfContact_S2 = 0
            End If
        Else
            Out_ArcOfContact_S1 = 0
            Out_ArcOfContact_S2 = 0
        End If

        ' Speeds and torques follow the ratio: n2 = n1/i, and each torque uses the same power, so
        ' T2 = i·T1. For example, ratio 2 at 1000 rpm and 5 kW gives 500 rpm, 47.75 and 95.49.
        ' cSpeed is the value completed above, so load flag 2 uses the derived speed.
        Out_Speed_S1 = cSpeed
        Out_Speed_S2 = Val(Out_Speed_S1 / Out_TrRatio_12)
        Out_Torque_S1 = cPower * 60000 / (2 * PI * Out_Speed_S1)
        Out_Torque_S2 = cPower * 60000 / (2 * PI * Out_Speed_S2)

        '------------Common Force Calculations----------
        Out_circumferetialVelocity = PI * Out_PitchDiameter_S1 * Out_Speed_S1 / 60000
        ' Chain speed on sprocket 1 is v = π·d1·n1/60000, for example 4.04 for 77.16 at 1000 rpm.
        ' Tractive force is 1000·P/v, which is 1238 for 5 kW. The total tensile force adds the
        ' centrifugal part to it.
        Out_TractiveForce = Val(1000 * cPower / Out_circumferetialVelocity)
        ' Centrifugal force is q·v²/9.81, with q the table's weight per metre (N/m) for the chosen
        ' strand count. It grows with the square of chain speed.
        Out_CentrifugalForce = Val(Chainweight / 9.81 * Out_circumferetialVelocity ^ 2)
        Out_TotalTensileForce = Out_TractiveForce + Out_CentrifugalForce

        ' ANSI takes the tooth factor from its own table and checks only the load coefficients.
        ' ISO, DIN and JIS use a formula for the tooth factor and also check joint pressure,
        ' looking up friction by Out_CD12Corrected.
        If StdChoosen = 1 Then
            'Chain rating Calculations for ANSI
            Cal_PowerRatingANSI(cNoOfTeeth_S1, cChainTypeID, cChainNumberID, cSpeed, cNoOfStrands)
            Cal_LoadCoefficientANSI(cApplicationFactor, Out_TotalTensileForce, Out_circumferetialVelocity, cSpeed, Out_CD12Corrected, cNoOfTeeth_S1, Out_TrRatio_12, cNoOfStrands)
        ElseIf (StdChoosen = 2 Or StdChoosen = 3 Or StdChoosen = 4) Then 'ISO,DIN,JIS
            'Chain rating Calculations for ISO_DIN
            Cal_PowerRatingISO_DIN_JIS(StdChoosen, cNoOfTeeth_S1, cChainTypeID, cChainNumberID, cSpeed, cNoOfStrands)
            Cal_JointPressure(cApplicationFactor, Out_TotalTensileForce, Out_circumferetialVelocity, cSpeed, Out_CD12Corrected, cNoOfTeeth_S1, Out_TrRatio_12, cNoOfStrands)
        End If
    End Function
#End Region
#Region "PrepChains_CD_3"
    ''' <summary>
    ''' Three-sprocket version of prepChains_CD_2, with the same reset, strand check, load
    ''' completion and chain read. For the geometry it hands the distances and diameters to
    ''' Criteria_1 (distances 1-2, 1-3 and 2-3 known) or to Criteria_2 (distances 1-2 and 1-3 plus
    ''' the link count known). These compute the chain length, link count, arcs of contact and a
    ''' corrected 1-3 or 2-3 distance. The profile, speeds, torques and forces are then worked out
    ''' for all three sprockets, and the same rating checks run on sprocket 1.
    ''' </summary>
    Function prepChains_CD_3(ByVal StdChoosen As Int16, ByVal cDCriteriaFlag As Int16, ByVal cDMethodFlag As Int16, ByVal cLoadFlag As Int16, ByVal cNoOfChainLinksFlag As Int16, ByVal cPower As Double, ByVal cTorque As Double, ByVal cSpeed As Double, ByVal cEfficiency As Double, ByVal cServiceFactor As Double, ByVal cApplicationFactor As Double, _
                                 ByVal cChainTypeID As Int16, ByVal cChainNumberID As Int16, ByVal cNoOfTeeth_S1 As Double, ByVal cTrRatio12 As Double, ByVal cTrRatio13 As Double, ByVal cNoOfStrands As Int16, _
                                 ByVal cCenterDistance12 As Double, ByVal cCenterDistance13 As Double, ByVal cCenterDistance23 As Double, ByVal cCDFlag13 As Int32, ByVal cCDFlag23 As Int32)
        Dim tempcpower As Double
        Dim corr_ratio, corr_ratio13 As Double
        Dim c, d As Double
        Dim Loop_j As Int32
        Dim ratio, ratio13 As Double
        Dim Rnd As Integer
        ' As in the two-sprocket routine, this must run before any Out_ field is written.
        ClearAllVariables()
        ' Same multi-strand restriction and code 12 as the two-sprocket routine.
        If StdChoosen = 1 Then
            If cNoOfStrands > 1 Then
                Select Case cChainNumberID
                    Case 1 To 3
                        FailureNumber = 12
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                End Select
            End If
        ElseIf StdChoosen = 2 Then
            If cNoOfStrands > 1 And cChainTypeID = 0 Then
                Select Case cChainNumberID
                    Case 1, 2, 4, 5, 6, 7
                        FailureNumber = 12
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                End Select
            End If
        ElseIf StdChoosen = 3 Then
            If cNoOfStrands > 1 Then
                Select Case cChainNumberID
                    Case 1, 2, 5, 6, 7, 8, 9
                        FailureNumber = 12
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                End Select
            End If
        ElseIf StdChoosen = 4 Then
            If cNoOfStrands > 1 And cChainTypeID = 0 Then
                Select Case cChainNumberID
                    Case 1, 2, 4, 5, 6, 7
                        FailureNumber = 12
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                End Select
            End If
        End If
        ' Same load completion as the two-sprocket routine; the completed cPower and cSpeed drive
        ' all later torques and forces.
        If cLoadFlag = 0 Then
            Out_InputPower = cPower
            cTorque = cPower * 60000 / (2 * PI * cSpeed)
            Out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 1 Then
            cPower = 2 * PI * cSpeed * cTorque / 60000
            Out_InputPower = cPower
            Out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 2 Then
            Out_InputPower = cPower
            cSpeed = cPower * 60000 / (2 * PI * cTorque)
            Out_DesignPower = Val(cPower * cServiceFactor)
        End If
        Out_NoOfChainStrands = cNoOfStrands
        ' Chain dimensions must be read before the branches below, which all divide by
        ' Out_ChainPitch.
        If StdChoosen = 1 Then
            ANSI_ChainParameters(StdChoosen, cChainTypeID, cChainNumberID, cNoOfStrands)
        ElseIf StdChoosen = 2 Then
            ISO_ChainParameters(StdChoosen, cChainTypeID, cChainNumberID, cNoOfStrands)
        ElseIf StdChoosen = 3 Then
            DIN_ChainParameters(StdChoosen, cChainTypeID, cChainNumberID, cNoOfStrands)
        ElseIf StdChoosen = 4 Then
            JIS_ChainParameters(StdChoosen, cChainTypeID, cChainNumberID, cNoOfStrands)
        End If
        'calculations for the Center distance 1-2 and 1-3 as known parameter
        If (cDCriteriaFlag = 0 And cDMethodFlag = 0) Then
            ' When DMethodFlag is 0, cTrRatio12 and cTrRatio13 carry the tooth counts of sprockets
            ' 2 and 3.
            Out_NoOfTeeth_S1 = cNoOfTeeth_S1
            Out_NoOfTeeth_S2 = cTrRatio12
            Out_NoOfTeeth_S3 = cTrRatio13
            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / cNoOfTeeth_S1 * (PI / 180))
            Out_PitchDiameter_S2 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S2 * (PI / 180))
            Out_PitchDiameter_S3 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S3 * (PI / 180))
            Out_CenterDistance_12 = cCenterDistance12
            Out_CenterDistance_13 = cCenterDistance13
            Out_CenterDistance_23 = cCenterDistance23
            Out_TrRatio_12 = Out_PitchDiameter_S2 / Out_PitchDiameter_S1
            Out_TrRatio_13 = Out_PitchDiameter_S3 / Out_PitchDiameter_S1
            ' ratio is the diameter ratio of sprocket 3 to sprocket 2, which the criteria use for
            ' the minimum 2-3 distance.
            ratio = Out_PitchDiameter_S3 / Out_PitchDiameter_S2
            Out_MaxTipDiameter_S1 = Out_PitchDiameter_S1 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S2 = Out_PitchDiameter_S2 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S3 = Out_PitchDiameter_S3 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MinTipDiameter_S1 = Out_PitchDiameter_S1 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S1) - Out_RollerDiameter
            Out_MinTipDiameter_S2 = Out_PitchDiameter_S2 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S2) - Out_RollerDiameter
            Out_MinTipDiameter_S3 = Out_PitchDiameter_S3 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S3) - Out_RollerDiameter
            ' cCDFlag13 and cCDFlag23 tell Criteria_1 which distance it may stretch when an even
            ' link count needs an extra link; 1-3 is taken when both are set.
            Criteria_1(StdChoosen, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3, Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2, Out_MaxTipDiameter_S3, Out_CenterDistance_12, Out_CenterDistance_13, Out_CenterDistance_23, Out_TrRatio_12, Out_TrRatio_13, ratio, _
                      cCDFlag13, cCDFlag23, cNoOfChainLinksFlag)
            'calculations for the number of links known parameter
        ElseIf (cDCriteriaFlag = 1 And cDMethodFlag = 0) Then
            Out_NoOfTeeth_S1 = cNoOfTeeth_S1
            Out_NoOfTeeth_S2 = cTrRatio12
            Out_NoOfTeeth_S3 = cTrRatio13
            ' In this mode cCenterDistance23 carries the link count, and Criteria_2 derives the
            ' 2-3 distance from its minimum upward.
            Out_NoOfChainLinks = cCenterDistance23

            Out_CenterDistance_12 = cCenterDistance12
            Out_CenterDistance_13 = cCenterDistance13

            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / cNoOfTeeth_S1 * (PI / 180))
            Out_PitchDiameter_S2 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S2 * (PI / 180))
            Out_PitchDiameter_S3 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S3 * (PI / 180))
            Out_TrRatio_12 = Out_PitchDiameter_S2 / Out_PitchDiameter_S1
            Out_TrRatio_13 = Out_PitchDiameter_S3 / Out_PitchDiameter_S1
            ratio = Out_PitchDiameter_S3 / Out_PitchDiameter_S2
            Out_MaxTipDiameter_S1 = Out_PitchDiameter_S1 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S2 = Out_PitchDiameter_S2 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S3 = Out_PitchDiameter_S3 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MinTipDiameter_S1 = Out_PitchDiameter_S1 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S1) - Out_RollerDiameter
            Out_MinTipDiameter_S2 = Out_PitchDiameter_S2 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S2) - Out_RollerDiameter
            Out_MinTipDiameter_S3 = Out_PitchDiameter_S3 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S3) - Out_RollerDiameter
            Criteria_2(StdChoosen, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3, Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2, Out_MaxTipDiameter_S3, Out_CenterDistance_12, Out_CenterDistance_13, Out_NoOfChainLinks, Out_TrRatio_12, Out_TrRatio_13, ratio, _
            cCDFlag13, cCDFlag23)
            'calculations for the Transmission ratio 1-2 and 1-3 as known parameter
        ElseIf (cDCriteriaFlag = 0 And cDMethodFlag = 1) Then
            Out_NoOfTeeth_S1 = cNoOfTeeth_S1
            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / cNoOfTeeth_S1 * (PI / 180))
            ' The pitch diameters keep the exact ratios, while the tooth counts below are
            ' formatted to whole numbers. The ratios recomputed from the diameters therefore equal
            ' the given ones.
            Out_PitchDiameter_S2 = Val(Out_PitchDiameter_S1 * cTrRatio12)
            Out_PitchDiameter_S3 = Val(Out_PitchDiameter_S1 * cTrRatio13)

            Out_TrRatio_12 = cTrRatio12
            Out_TrRatio_13 = cTrRatio13

            Out_NoOfTeeth_S2 = cNoOfTeeth_S1 * Out_TrRatio_12
            Out_NoOfTeeth_S2 = regionalObj.FormatNumber(Out_NoOfTeeth_S2, "0")
            Out_NoOfTeeth_S3 = cNoOfTeeth_S1 * Out_TrRatio_13
            Out_NoOfTeeth_S3 = regionalObj.FormatNumber(Out_NoOfTeeth_S3, "0")
            Out_CenterDistance_12 = cCenterDistance12
            Out_CenterDistance_13 = cCenterDistance13
            Out_CenterDistance_23 = cCenterDistance23
            Out_TrRatio_12 = Out_PitchDiameter_S2 / Out_PitchDiameter_S1
            Out_TrRatio_13 = Out_PitchDiameter_S3 / Out_PitchDiameter_S1
            ratio = Out_PitchDiameter_S3 / Out_PitchDiameter_S2

            Out_MaxTipDiameter_S1 = Out_PitchDiameter_S1 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S2 = Out_PitchDiameter_S2 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S3 = Out_PitchDiameter_S3 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MinTipDiameter_S1 = Out_PitchDiameter_S1 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S1) - Out_RollerDiameter
            Out_MinTipDiameter_S2 = Out_PitchDiameter_S2 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S2) - Out_RollerDiameter
            Out_MinTipDiameter_S3 = Out_PitchDiameter_S3 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S3) - Out_RollerDiameter
            Criteria_1(StdChoosen, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3, Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2, Out_MaxTipDiameter_S3, Out_CenterDistance_12, Out_CenterDistance_13, Out_CenterDistance_23, Out_TrRatio_12, Out_TrRatio_13, ratio, _
            cCDFlag13, cCDFlag23, cNoOfChainLinksFlag)
            'calculations for the transmission ratio and no of links as known parameter
        ElseIf (cDCriteriaFlag = 1 And cDMethodFlag = 1) Then
            Out_NoOfTeeth_S1 = cNoOfTeeth_S1
            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / cNoOfTeeth_S1 * (PI / 180))
            Out_PitchDiameter_S2 = Val(Out_PitchDiameter_S1 * cTrRatio12)
            Out_PitchDiameter_S3 = Val(Out_PitchDiameter_S1 * cTrRatio13)

            Out_TrRatio_12 = cTrRatio12
            Out_TrRatio_13 = cTrRatio13

            Out_NoOfTeeth_S2 = cNoOfTeeth_S1 * Out_TrRatio_12
            Out_NoOfTeeth_S2 = regionalObj.FormatNumber(Out_NoOfTeeth_S2, "0")
            Out_NoOfTeeth_S3 = cNoOfTeeth_S1 * Out_TrRatio_13
            Out_NoOfTeeth_S3 = regionalObj.FormatNumber(Out_NoOfTeeth_S3, "0")
            Out_NoOfChainLinks = cCenterDistance23
            Out_CenterDistance_12 = cCenterDistance12
            Out_CenterDistance_13 = cCenterDistance13
            ' Here the diameters are rebuilt from the formatted tooth counts, so the ratios
            ' recomputed below come from whole teeth rather than the given ratios. For example, z1
            ' 19 and ratio 2.1 become 40 teeth and a ratio of about 2.10.
            Out_PitchDiameter_S1 = Out_ChainPitch / Math.Sin(180 / cNoOfTeeth_S1 * (PI / 180))
            Out_PitchDiameter_S2 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S2 * (PI / 180))
            Out_PitchDiameter_S3 = Out_ChainPitch / Math.Sin(180 / Out_NoOfTeeth_S3 * (PI / 180))
            Out_TrRatio_12 = Out_PitchDiameter_S2 / Out_PitchDiameter_S1
            Out_TrRatio_13 = Out_PitchDiameter_S3 / Out_PitchDiameter_S1
            ratio = Out_PitchDiameter_S3 / Out_PitchDiameter_S2
            Out_MaxTipDiameter_S1 = Out_PitchDiameter_S1 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S2 = Out_PitchDiameter_S2 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MaxTipDiameter_S3 = Out_PitchDiameter_S3 + 1.25 * Out_ChainPitch - Out_RollerDiameter
            Out_MinTipDiameter_S1 = Out_PitchDiameter_S1 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S1) - Out_RollerDiameter
            Out_MinTipDiameter_S2 = Out_PitchDiameter_S2 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S2) - Out_RollerDiameter
            Out_MinTipDiameter_S3 = Out_PitchDiameter_S3 + Out_ChainPitch * (1 - 1.6 / Out_NoOfTeeth_S3) - Out_RollerDiameter
            Criteria_2(StdChoosen, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3, Out_MaxTipDiameter_S1, Out_MaxTipDiameter_S2, Out_MaxTipDiameter_S3, Out_CenterDistance_12, Out_CenterDistance_13, Out_NoOfChainLinks, Out_TrRatio_12, Out_TrRatio_13, ratio, _
                       cCDFlag13, cCDFlag23)
        End If
        ' Replaces the geometric length found by the criteria with whole links times pitch, so the
        ' reported length is a multiple of the pitch.
        Out_ChainLength = Out_NoOfChainLinks * Out_ChainPitch
        Out_MaxRollerSeatAngle_S1 = 140 - 90 / cNoOfTeeth_S1
        Out_MinRollerSeatAngle_S1 = 120 - 90 / cNoOfTeeth_S1
        Out_MaxRollerSeatAngle_S2 = 140 - 90 / Out_NoOfTeeth_S2
        Out_MinRollerSeatAngle_S2 = 120 - 90 / Out_NoOfTeeth_S2
        Out_MaxRollerSeatAngle_S3 = 140 - 90 / Out_NoOfTeeth_S3
        Out_MinRollerSeatAngle_S3 = 120 - 90 / Out_NoOfTeeth_S3

        Out_MinToothFlankRadius_S1 = 0.12 * Out_RollerDiameter * (cNoOfTeeth_S1 + 2)
        Out_MaxToothFlankRadius_S1 = 0.008 * Out_RollerDiameter * (cNoOfTeeth_S1 ^ 2 + 180)
        Out_MinToothFlankRadius_S2 = 0.12 * Out_RollerDiameter * (Out_NoOfTeeth_S2 + 2)
        Out_MaxToothFlankRadius_S2 = 0.008 * Out_RollerDiameter * (Out_NoOfTeeth_S2 ^ 2 + 180)
        Out_MinToothFlankRadius_S3 = 0.12 * Out_RollerDiameter * (Out_NoOfTeeth_S3 + 2)
        Out_MaxToothFlankRadius_S3 = 0.008 * Out_RollerDiameter * (Out_NoOfTeeth_S3 ^ 2 + 180)
        Out_MinRootDiameter_S1 = Out_PitchDiameter_S1 - Out_RollerDiameter
        Out_MinRootDiameter_S2 = Out_PitchDiameter_S2 - Out_RollerDiameter
        Out_MinRootDiameter_S3 = Out_PitchDiameter_S3 - Out_RollerDiameter

        ' Same shroud diameter rules as the two-sprocket routine, applied to all three sprockets.
        If StdChoosen = 1 Then
            ''------ROLLER chain-----------
            If cChainNumberID = 1 Or cChainNumberID = 2 Then
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                Out_MaxShroudDiameter_S3 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S3 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
            Else
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S3 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S3 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
            End If
            If cChainNumberID = 3 Then
                Out_ToothSideRelief = 0.06 * Out_ChainPitch
            Else
                Out_ToothSideRelief = 0.13 * Out_ChainPitch
            End If
        ElseIf StdChoosen = 2 Or StdChoosen = 4 Then  'ISO,JIS
            If cChainTypeID = 0 Then
                If cChainNumberID = 1 Or cChainNumberID = 2 Then
                    Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                    Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                    Out_MaxShroudDiameter_S3 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S3 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                Else
                    Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                    Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                    Out_MaxShroudDiameter_S3 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S3 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                End If
            Else 'for ISO and JIS type B
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S3 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S3 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
            End If
            ' Here the 0.06p relief applies only to type 0 chains with numbers 4 to 7; every other
            ' type gets 0.13p.
            If cChainTypeID = 0 Then
                If cChainNumberID = 4 Or cChainNumberID = 5 Or cChainNumberID = 6 Or cChainNumberID = 7 Then
                    Out_ToothSideRelief = 0.06 * Out_ChainPitch
                Else
                    Out_ToothSideRelief = 0.13 * Out_ChainPitch
                End If
            Else 'for ISO and JIS type B
                Out_ToothSideRelief = 0.13 * Out_ChainPitch
            End If
        ElseIf StdChoosen = 3 Then  ' DIN
            If cChainNumberID = 1 Or cChainNumberID = 2 Then
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
                Out_MaxShroudDiameter_S3 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S3 * (PI / 180))) - 1.05 * Out_InnerPlateDepth - 1 - 0.4
            Else
                Out_MaxShroudDiameter_S1 = Out_ChainPitch * (1 / Math.Tan(180 / cNoOfTeeth_S1 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S2 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S2 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
                Out_MaxShroudDiameter_S3 = Out_ChainPitch * (1 / Math.Tan(180 / Out_NoOfTeeth_S3 * (PI / 180))) - 1.04 * Out_InnerPlateDepth - 0.76
            End If
            If cChainNumberID = 5 Or cChainNumberID = 6 Or cChainNumberID = 7 Or cChainNumberID = 8 Or cChainNumberID = 9 Then
                Out_ToothSideRelief = 0.06 * Out_ChainPitch
            Else
                Out_ToothSideRelief = 0.13 * Out_ChainPitch
            End If
        End If
        If Out_ChainPitch <= 12.7 Then
            If cNoOfStrands = 1 Then
                Out_ToothWidth = 0.93 * Out_WidthInnerPlate
            ElseIf cNoOfStrands = 2 Then
                Out_ToothWidth = 0.91 * Out_WidthInnerPlate
            ElseIf cNoOfStrands = 3 Then
                Out_ToothWidth = 0.89 * Out_WidthInnerPlate
            End If
        ElseIf Out_ChainPitch > 12.7 Then
            If cNoOfStrands = 1 Then
                Out_ToothWidth = 0.95 * Out_WidthInnerPlate
            ElseIf cNoOfStrands = 2 Then
                Out_ToothWidth = 0.93 * Out_WidthInnerPlate
            ElseIf cNoOfStrands = 3 Then
                Out_ToothWidth = 0.91 * Out_WidthInnerPlate
            End If
        End If
        Out_MaxRollerSeatingRadius_S1 = 0.505 * Out_RollerDiameter + 0.069 * (Out_RollerDiameter ^ 0.3333333333333333)
        Out_MinRollerSeatingRadius_S1 = 0.505 * Out_RollerDiameter
        Out_MaxRollerSeatingRadius_S2 = 0.505 * Out_RollerDiameter + 0.069 * (Out_RollerDiameter ^ 0.3333333333333333)
        Out_MinRollerSeatingRadius_S2 = 0.505 * Out_RollerDiameter
        Out_MaxRollerSeatingRadius_S3 = 0.505 * Out_RollerDiameter + 0.069 * (Out_RollerDiameter ^ 0.3333333333333333)
        Out_MinRollerSeatingRadius_S3 = 0.505 * Out_RollerDiameter
        Out_WidthOverTeeth = (cNoOfStrands - 1) * Out_TransversePitch + Out_ToothWidth
        Out_ToothSideRadius = Out_ChainPitch
        ' Each driven sprocket's speed is the input speed divided by its ratio to sprocket 1, and
        ' each torque uses the same power at that speed.
        Out_Speed_S1 = cSpeed
        Out_Speed_S2 = Val(Out_Speed_S1 / Out_TrRatio_12)
        Out_Speed_S3 = Val(Out_Speed_S1 / Out_TrRatio_13)
        Out_Torque_S1 = cPower * 60000 / (2 * PI * Out_Speed_S1)
        Out_Torque_S2 = cPower * 60000 / (2 * PI * Out_Speed_S2)
        Out_Torque_S3 = cPower * 60000 / (2 * PI * Out_Speed_S3)
        'Common Force Calculations
        Out_circumferetialVelocity = PI * Out_PitchDiameter_S1 * Out_Speed_S1 / 60000
        ' Tractive and centrifugal forces use the chain speed on sprocket 1, as in the
        ' two-sprocket routine.
        Out_TractiveForce = Val(1000 * cPower / Out_circumferetialVelocity)
        Out_CentrifugalForce = Val(Chainweight / 9.81 * (Out_circumferetialVelocity) ^ 2)
        Out_TotalTensileForce = Out_TractiveForce + Out_CentrifugalForce
        ' Rating and load checks use sprocket 1's tooth count and the input speed.
        If StdChoosen = 1 Then
            'Chain rating Calculations for ANSI
            Cal_PowerRatingANSI(cNoOfTeeth_S1, cChainTypeID, cChainNumberID, cSpeed, cNoOfStrands)
            Cal_LoadCoefficientANSI(cApplicationFactor, Out_TotalTensileForce, Out_circumferetialVelocity, cSpeed, Out_CD12Corrected, cNoOfTeeth_S1, Out_TrRatio_12, cNoOfStrands)
        ElseIf StdChoosen = 2 Or StdChoosen = 3 Or StdChoosen = 4 Then 'ISO_DIN_JIS
            'Chain rating Calculations for ISO_DIN
            Cal_PowerRatingISO_DIN_JIS(StdChoosen, cNoOfTeeth_S1, cChainTypeID, cChainNumberID, cSpeed, cNoOfStrands)
            ' The joint-pressure check receives the 1-2 center distance as entered or derived, not
            ' a corrected one.
            Cal_JointPressure(cApplicationFactor, Out_TotalTensileForce, Out_circumferetialVelocity, cSpeed, Out_CenterDistance_12, cNoOfTeeth_S1, Out_TrRatio_12, cNoOfStrands)
        End If
    End Function
#End Region


    '***********************************************************************************************************

#Region "ISO Parameters"
    ''' <summary>
    ''' Reads one row of chain dimensions for an ISO chain, chosen by type (0 for the A table, 1 for
    ''' AH, 2 for B) and by the shifted chain number. The values go into the Out_ dimension fields,
    ''' Chainweight and MinTensileForce. Columns 2 to 11 hold the dimensions, 12 to 14 the tensile
    ''' force and 15 to 17 the weight for one to three strands. A type outside 0 to 2 leaves
    ''' Tempstr1 holding the previous query text.
    ''' </summary>
    Private Function ISO_ChainParameters(ByVal StdChoosen As Int16, ByVal dChainTypeID As Int16, ByVal dChainNumberID As Int16, ByVal dNoofStrands As Int16)
        'ISO_PITCH
        '0 ISO CHAIN A,A2(PITCH NO)
        '1 ISO CHAIN AH(PITCH NO)
        '2 ISO CHAIN B(PITCH NO)

        If dChainTypeID = 0 Then
            Tempstr1 = "select * from Chain_DimensionsA where ID=" & dChainNumberID
        ElseIf dChainTypeID = 1 Then
            Tempstr1 = "select * from Chain_DimensionsAH where ID=" & dChainNumberID
        ElseIf dChainTypeID = 2 Then
            Tempstr1 = "select * from Chain_DimensionsB where ID=" & dChainNumberID
        End If
        ' These local objects shadow the module ones, so each ISO read fills an empty data set.
        Dim DataAdapter1 As New System.Data.SQLite.SQLiteDataAdapter
        Dim DataSet1 As New DataSet
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        Dim M As Integer
        ' When no row matches, every field keeps its previous value (zero after
        ' ClearAllVariables), which later shows up as a zero pitch.
        For M = 0 To DataSet1.Tables(0).Rows.Count - 1
            Out_ChainPitch = DataSet1.Tables(0).Rows(M).Item(2)
            Out_RollerDiameter = DataSet1.Tables(0).Rows(M).Item(3)
            Out_WidthInnerPlate = DataSet1.Tables(0).Rows(M).Item(4)
            Out_BearingPinDiameter = DataSet1.Tables(0).Rows(M).Item(5)
            Out_BushBore = DataSet1.Tables(0).Rows(M).Item(6)
            Out_ChainPathDepth = DataSet1.Tables(0).Rows(M).Item(7)
            Out_InnerPlateDepth = DataSet1.Tables(0).Rows(M).Item(8)
            Out_TransversePitch = DataSet1.Tables(0).Rows(M).Item(9)
            Out_WidthInnerLink = DataSet1.Tables(0).Rows(M).Item(10)
            Out_WidthOuterPlate = DataSet1.Tables(0).Rows(M).Item(11)
            ' More than three strands reads neither weight nor tensile force, leaving the values
            ' from the previous read.
            If dNoofStrands = 1 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(15)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(12)
            ElseIf dNoofStrands = 2 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(16)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(13)
            ElseIf dNoofStrands = 3 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(17)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(14)
            End If
        Next
    End Function
#End Region
#Region "ANSI Parameters"
    ''' <summary>
    ''' ANSI reader with the same column layout as the ISO reader, but a single table and the
    ''' module-level adapter and data set. The module DataSet1 persists between calls, so the loop
    ''' runs over every row in its first table and the last row's values remain.
    ''' </summary>
    Private Function ANSI_ChainParameters(ByVal StdChoosen As Int16, ByVal dChainTypeID As Int16, ByVal dChainNumberID As Int16, ByVal dNoofStrands As Int16)
        Tempstr1 = "select * from Chain_Dimensions where ID=" & dChainNumberID
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        Dim M As Integer
        For M = 0 To DataSet1.Tables(0).Rows.Count - 1
            Out_ChainPitch = DataSet1.Tables(0).Rows(M).Item(2)
            Out_RollerDiameter = DataSet1.Tables(0).Rows(M).Item(3)
            Out_WidthInnerPlate = DataSet1.Tables(0).Rows(M).Item(4)
            Out_BearingPinDiameter = DataSet1.Tables(0).Rows(M).Item(5)
            Out_BushBore = DataSet1.Tables(0).Rows(M).Item(6)
            Out_ChainPathDepth = DataSet1.Tables(0).Rows(M).Item(7)
            Out_InnerPlateDepth = DataSet1.Tables(0).Rows(M).Item(8)
            Out_TransversePitch = DataSet1.Tables(0).Rows(M).Item(9)
            Out_WidthInnerLink = DataSet1.Tables(0).Rows(M).Item(10)
            Out_WidthOuterPlate = DataSet1.Tables(0).Rows(M).Item(11)
            If dNoofStrands = 1 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(15)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(12)
            ElseIf dNoofStrands = 2 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(16)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(13)
            ElseIf dNoofStrands = 3 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(17)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(14)
            End If
        Next
    End Function
#End Region
#Region "DIN Parameters"
    ''' <summary>
    ''' DIN reader: a single table, a local adapter and data set, and the same column layout as the
    ''' ISO reader.
    ''' </summary>
    Private Function DIN_ChainParameters(ByVal StdChoosen As Int16, ByVal dChainTypeID As Int16, ByVal dChainNumberID As Int16, ByVal dNoofStrands As Int16)
        Tempstr1 = "select * from Chain_Dimensions where ID=" & dChainNumberID
        Dim DataAdapter1 As New System.Data.SQLite.SQLiteDataAdapter
        Dim DataSet1 As New DataSet
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        Dim M As Integer
        For M = 0 To DataSet1.Tables(0).Rows.Count - 1
            Out_ChainPitch = DataSet1.Tables(0).Rows(M).Item(2)
            Out_RollerDiameter = DataSet1.Tables(0).Rows(M).Item(3)
            Out_WidthInnerPlate = DataSet1.Tables(0).Rows(M).Item(4)
            Out_BearingPinDiameter = DataSet1.Tables(0).Rows(M).Item(5)
            Out_BushBore = DataSet1.Tables(0).Rows(M).Item(6)
            Out_ChainPathDepth = DataSet1.Tables(0).Rows(M).Item(7)
            Out_InnerPlateDepth = DataSet1.Tables(0).Rows(M).Item(8)
            Out_TransversePitch = DataSet1.Tables(0).Rows(M).Item(9)
            Out_WidthInnerLink = DataSet1.Tables(0).Rows(M).Item(10)
            Out_WidthOuterPlate = DataSet1.Tables(0).Rows(M).Item(11)
            If dNoofStrands = 1 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(15)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(12)
            ElseIf dNoofStrands = 2 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(16)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(13)
            ElseIf dNoofStrands = 3 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(17)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(14)
            End If
        Next
    End Function
#End Region
#Region "JIS Parameters"
    ''' <summary>
    ''' JIS reader for type 0 (A table) and type 1 (B table), with the same column layout as the ISO
    ''' reader.
    ''' </summary>
    Private Function JIS_ChainParameters(ByVal StdChoosen As Int16, ByVal dChainTypeID As Int16, ByVal dChainNumberID As Int16, ByVal dNoofStrands As Int16)
        'JIS_PITCH
        '0 JIS CHAIN A(PITCH NO)
        '1 JIS CHAIN B(PITCH NO)
        If dChainTypeID = 0 Then
            Tempstr1 = "select * from Chain_DimensionsA where ID=" & dChainNumberID
        ElseIf dChainTypeID = 1 Then
            Tempstr1 = "select * from Chain_DimensionsB where ID=" & dChainNumberID
        End If
        Dim DataAdapter1 As New System.Data.SQLite.SQLiteDataAdapter
        Dim DataSet1 As New DataSet
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        Dim M As Integer
        For M = 0 To DataSet1.Tables(0).Rows.Count - 1
            Out_ChainPitch = DataSet1.Tables(0).Rows(M).Item(2)
            Out_RollerDiameter = DataSet1.Tables(0).Rows(M).Item(3)
            Out_WidthInnerPlate = DataSet1.Tables(0).Rows(M).Item(4)
            Out_BearingPinDiameter = DataSet1.Tables(0).Rows(M).Item(5)
            Out_BushBore = DataSet1.Tables(0).Rows(M).Item(6)
            Out_ChainPathDepth = DataSet1.Tables(0).Rows(M).Item(7)
            Out_InnerPlateDepth = DataSet1.Tables(0).Rows(M).Item(8)
            Out_TransversePitch = DataSet1.Tables(0).Rows(M).Item(9)
            Out_WidthInnerLink = DataSet1.Tables(0).Rows(M).Item(10)
            Out_WidthOuterPlate = DataSet1.Tables(0).Rows(M).Item(11)
            If dNoofStrands = 1 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(15)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(12)
            ElseIf dNoofStrands = 2 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(16)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(13)
            ElseIf dNoofStrands = 3 Then
                Chainweight = DataSet1.Tables(0).Rows(M).Item(17)
                MinTensileForce = DataSet1.Tables(0).Rows(M).Item(14)
            End If
        Next
    End Function
#End Region
#Region "MinimumCD_2"
    ''' <summary>
    ''' Minimum center distance from the two largest tip diameters, scaled by a factor that grows
    ''' with the ratio: 0.55 up to 3, 0.6 up to 4, 0.65 up to 5, 0.7 up to 6 and 0.75 above. For
    ''' tips 84.53 and 161.16 at ratio 1.99, this is 0.55 × 245.69 = 135.1. A ratio below 1 falls in
    ''' the first band, and a NaN ratio matches no band and returns 0.
    ''' </summary>
    Private Function MinimumCD_2(ByVal StdChoosen As Int16, ByVal cRatio12 As Double, ByVal cTipOD_S1 As Double, ByVal cTipOD_S2 As Double) As Double
        Dim sum, Centre_Distance As Double
        Dim MinCD_12 As Double 'corrected center distance 1-2
        If cRatio12 <= 3.0 Then      '1<=Ratio<3
            MinCD_12 = 0.55 * (cTipOD_S1 + cTipOD_S2)
        ElseIf (cRatio12 > 3.0 And cRatio12 <= 4.0) Then 'Ratio12>3 to Ratio12<4
            MinCD_12 = 0.6 * (cTipOD_S1 + cTipOD_S2)
        ElseIf (cRatio12 > 4 And cRatio12 <= 5) Then  '4<Ratio12<5
            MinCD_12 = 0.65 * (cTipOD_S1 + cTipOD_S2)
        ElseIf (cRatio12 > 5 And cRatio12 <= 6) Then   '5<Ratio12<6
            MinCD_12 = 0.7 * (cTipOD_S1 + cTipOD_S2)
        ElseIf (cRatio12 > 6 And cRatio12 <= 7) Then    '6<Ratio12<7
            MinCD_12 = 0.75 * (cTipOD_S1 + cTipOD_S2)
        ElseIf cRatio12 > 7 Then 'Ratio12=>7
            MinCD_12 = 0.75 * (cTipOD_S1 + cTipOD_S2)
        End If
        MinimumCD_2 = MinCD_12
    End Function
#End Region
#Region "Cal_JointPressure"
    '''Calculates the force/load and joint pressure
    Private Function Cal_JointPressure(ByVal eApplicationFactor As Double, ByVal eTotalForce As Double, ByVal eCircumVelocity As Double, ByVal eSpeed As Double, ByVal eCD_12 As Double, ByVal eNoOfTeeth_S1 As Double, ByVal eTrRatio As Double, ByVal eNoOfStrands As Int16) As Int32
        'calculates OUT force/load andjoint pressure 
        On Error Resume Next
        ' Because of On Error Resume Next above, a failing lookup or conversion moves on to the
        ' next statement instead of leaving the method. The static safety coefficient is the table
        ' tensile force × 1000 over the total force, and the dynamic one divides that by the
        ' application factor. For example, 17.8 with force 1300 and factor 1.5 gives 13.69 and
        ' 9.13.
        Out_StaticCoefficient = MinTensileForce * 1000 / eTotalForce
        Out_DynamicCoefficient = Out_StaticCoefficient / eApplicationFactor
        Dim units As String
        Dim category As Int32
        Dim d_sta, d_dyn, sp_press, fricc As Double
        ' The required minimums are interpolated from tables keyed by chain speed and by rpm, with
        ' the pitch as the second key. A result of 0 or -1 is treated as a failed lookup and
        ' raises code 17 or 16.
        d_sta = GetInterPolationResult(eCircumVelocity, Out_ChainPitch, "Chain_StaticCoefficient", "Velocity")
        d_dyn = GetInterPolationResult(eSpeed, Out_ChainPitch, "Chain_DynamicCoefficient", "RPM")
        ' Joint pressure is the total force over the bearing area: pin diameter × inner link width
        ' × strands. For example, 1300 over 4.45 × 7.75 × 1 gives 37.7. A zero area gives
        ' infinity, which the output step reports as 0.
        Out_CalJointPressure = (eTotalForce) / (Out_BearingPinDiameter * Out_WidthInnerLink * eNoOfStrands)

        '****************to get actual value from the function-GetInterPolationResult *********************
        sp_press = GetInterPolationResult(eCircumVelocity, eNoOfTeeth_S1, "Chain_SpecificPressure", "Velocity")
        ' The specific pressure is looked up by chain speed and the tooth count of sprocket 1. A
        ' result of 0 or -1 raises code 17, the same code as a failed static lookup.
        If sp_press = 0 Or sp_press = -1 Then
            FailureNumber = 17
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        '*************************************************************
        '*****************to get actual value from the function-GetInterPolationResult*****************
        If Math.Abs(eCD_12 / Out_ChainPitch) < 4 Then
            eCD_12 = 4
        End If
        ' The friction coefficient is looked up by center distance over pitch and by the ratio; a
        ' result of 0 or -1 raises code 19.
        fricc = GetInterPolationResult((eCD_12 / Out_ChainPitch), eTrRatio, "Chain_FrictionCoefficient", "CP_Ratio")
        If fricc = 0 Or fricc = -1 Then
            FailureNumber = 19
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        '*************************************************************

        If sp_press <> 0 And fricc <> 0 Then
            ' The allowed pressure is the specific pressure times the friction coefficient over
            ' the application factor. It stays 0 when either lookup returned 0, and the comparison
            ' below is then skipped.
            Out_AllowJointPressure = sp_press * fricc / eApplicationFactor
        End If

        If d_sta = 0 Or d_sta = -1 Then
            FailureNumber = 17
            FailureString = FailureString + CStr(FailureNumber) + "##"
        Else
            ' Code 3 when the computed static coefficient is below the interpolated minimum.
            If Out_StaticCoefficient < d_sta Then
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
        End If
        If d_dyn = 0 Or d_dyn = -1 Then
            FailureNumber = 16
            FailureString = FailureString + CStr(FailureNumber) + "##"
        Else
            ' Code 4 when the dynamic coefficient is below the rpm-based minimum.
            If Out_DynamicCoefficient < d_dyn Then
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
        End If


        ' Code 5 when the computed pressure exceeds the allowed one; the check runs only when both
        ' are nonzero.
        If Not Out_CalJointPressure = 0 And Not Out_AllowJointPressure = 0 Then
            If Out_CalJointPressure > Out_AllowJointPressure Then
                FailureNumber = 5
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
        End If
    End Function
#End Region
#Region "Cal_LoadCoefficientANSI"
    '''Calculates the force/load and joint pressure
    Private Function Cal_LoadCoefficientANSI(ByVal eApplicationFactor As Double, ByVal eTotalForce As Double, ByVal eCircumVelocity As Double, ByVal eSpeed As Double, ByVal eCD_12 As Double, ByVal eNoOfTeeth_S1 As Double, ByVal eTrRatio As Double, ByVal eNoOfStrands As Int16) As Int32
        'calculates OUT force/load andjoint pressure 

        Out_StaticCoefficient = MinTensileForce * 1000 / eTotalForce
        ' Same coefficients and table lookups as Cal_JointPressure, without the pressure check.
        ' The return value is 1 after a static failure and 2 after a dynamic one (2 wins when both
        ' fail), but the prep routines discard it and rely on the codes.
        Out_DynamicCoefficient = Out_StaticCoefficient / eApplicationFactor
        Dim units As String
        Dim category As Int32

        Dim stemp As String
        Dim d_sta, d_dyn As Double
        d_sta = GetInterPolationResult(eCircumVelocity, Out_ChainPitch, "Chain_StaticCoefficient", "Velocity")
        d_dyn = GetInterPolationResult(eSpeed, Out_ChainPitch, "Chain_DynamicCoefficient", "RPM")
        If d_sta = 0 Or d_sta = -1 Then
            FailureNumber = 17
            FailureString = FailureString + CStr(FailureNumber) + "##"
        Else
            If Out_StaticCoefficient < d_sta Then
                Cal_LoadCoefficientANSI = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
        End If
        If d_dyn = 0 Or d_dyn = -1 Then
            FailureNumber = 16
            FailureString = FailureString + CStr(FailureNumber) + "##"
        Else
            If Out_DynamicCoefficient < d_dyn Then
                Cal_LoadCoefficientANSI = 2
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
        End If
    End Function
#End Region
#Region "Cal_PowerRatingANSI"
    ''' <summary>
    ''' Rated power for the chosen chain, corrected for sprocket size and strand count, and compared
    ''' with the design power. The rating comes from the rating-table column for the chain number at
    ''' the input rpm. The tooth factor comes from a tooth-count table, and code 20 is raised when
    ''' it is 0 or -1. The corrected power is rating × tooth factor × strand factor × 0.746, and
    ''' code 2 is raised when it falls below the design power.
    ''' </summary>
    Private Function Cal_PowerRatingANSI(ByVal aNoOfTeeth_S1 As Double, ByVal aChainTypeID As Int16, ByVal aChainNumberID As Int16, ByVal aSpeed As Double, ByVal aNoOfStrands As Int16) As Int32
        'Calculates the Rated power
        Dim bChainPowerRating, cChainPowerRating, dChainPowerRating, eChainPowerRating, fChainPowerRating, gChainPowerRating, hChainPowerRating, jChainPowerRating As Double
        '----------------ANSI
        Dim tField As String
        Dim tSpeed As Double
        ' Maps the chain number to the name of that chain's column in the rating table.
        tField = getFieldNameForFieldNumber("Chain_PowerRating", aChainNumberID)
        tSpeed = aSpeed
        ' FetchRecords fills the reference arguments. The code treats gChainPowerRating as a
        ' status: 1 means GetInterpolForMiddleY1 must interpolate from the fetched values, and -1
        ' is kept as it is and later raises code 16.
        FetchRecords("Chain_PowerRating", tField, "RPM", aSpeed, False, dChainPowerRating, tSpeed, hChainPowerRating, eChainPowerRating, gChainPowerRating, jChainPowerRating)
        Select Case gChainPowerRating
            Case -1
            Case 1
                gChainPowerRating = GetInterpolForMiddleY1(dChainPowerRating, tSpeed, hChainPowerRating, eChainPowerRating, jChainPowerRating)
        End Select
        ' Whatever gChainPowerRating holds after the Select becomes the rating used below: an
        ' interpolated value, -1, or any other value that came back.
        cChainPowerRating = gChainPowerRating
        bChainPowerRating = cChainPowerRating
        '*********************************************************
        Dim tempcpower As Double 'temporary chainpower
        Dim temp_NoOfTeeth_S1 As Double

        tempcpower = bChainPowerRating
        ' The same fetch-and-interpolate pair reads the tooth factor from the Factor column, keyed
        ' by the tooth count of sprocket 1.
        tField = "Factor"
        tSpeed = aNoOfTeeth_S1
        FetchRecords("Chain_ToothFactor", tField, "Teeth", aNoOfTeeth_S1, False, dChainPowerRating, tSpeed, hChainPowerRating, eChainPowerRating, gChainPowerRating, jChainPowerRating)
        Select Case gChainPowerRating
            Case -1
            Case 1
                gChainPowerRating = GetInterpolForMiddleY1(dChainPowerRating, tSpeed, hChainPowerRating, eChainPowerRating, jChainPowerRating)
        End Select
        dChainPowerRating = gChainPowerRating
        '*********************************************************
        If dChainPowerRating = -1 Or dChainPowerRating = 0 Then
            FailureNumber = 20
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        Out_ToothCorrectionFactor = dChainPowerRating
        ' Strand factor is 1, 1.7, 2.5 or 3.3 for one to four strands. Any other count leaves it
        ' at the 0 from ClearAllVariables, which zeroes the corrected power and raises code 2.
        If aNoOfStrands = 1 Then
            Out_MultipleStrandFactor = 1
        ElseIf aNoOfStrands = 2 Then
            Out_MultipleStrandFactor = 1.7
        ElseIf aNoOfStrands = 3 Then
            Out_MultipleStrandFactor = 2.5
        ElseIf aNoOfStrands = 4 Then
            Out_MultipleStrandFactor = 3.3
        End If
        If bChainPowerRating = -1 Or bChainPowerRating = 0 Then
            FailureNumber = 16
            FailureString = FailureString + CStr(FailureNumber) + "##"
        Else
            ' For example, rating 5.0, tooth factor 1.0 and two strands give 5.0 × 1.0 × 1.7 ×
            ' 0.746 = 6.34.
            Out_CalCorrectedPower = bChainPowerRating * Out_ToothCorrectionFactor * Out_MultipleStrandFactor
            Out_CalCorrectedPower = Out_CalCorrectedPower * 0.746
            If Out_CalCorrectedPower < Out_DesignPower Then
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
        End If
    End Function
#End Region
#Region "Cal_PowerRatingISO_DIN_JIS"
    ''' <summary>
    ''' ISO, DIN and JIS version of the rating check. The table is chosen by standard and chain
    ''' type: A, AH or B for ISO, a single table for DIN, and A or B for JIS. The rating is read and
    ''' interpolated as in the ANSI routine, but the tooth factor comes from a formula instead of a
    ''' table. The strand factor, the 0.746 scale and code 2 follow the ANSI routine. An unknown
    ''' type leaves tTable unset.
    ''' </summary>
    Private Function Cal_PowerRatingISO_DIN_JIS(ByVal aStdChoosen As Int16, ByVal aNoOfTeeth_S1 As Double, ByVal aChainTypeID As Int16, ByVal aChainNumberID As Int16, ByVal aSpeed As Double, ByVal aNoOfStrands As Int16) As Int32
        'Calculates the Rated power
        Dim bChainPowerRating, cChainPowerRating, dChainPowerRating, eChainPowerRating, fChainPowerRating, gChainPowerRating, hChainPowerRating, jChainPowerRating As Double
        Dim tTable As String
        If aStdChoosen = 2 Then
            If aChainTypeID = 0 Then '"ISO_A"
                tTable = "Chain_PowerRatingA"
            ElseIf aChainTypeID = 1 Then 'ISO_AH
                tTable = "Chain_PowerRatingAH"
            ElseIf aChainTypeID = 2 Then 'ISO_B
                tTable = "Chain_PowerRatingB"
            End If
        ElseIf aStdChoosen = 3 Then 'DIN
            tTable = "Chain_PowerRating"
        ElseIf aStdChoosen = 4 Then  'JIS
            If aChainTypeID = 0 Then ' A
                tTable = "Chain_PowerRatingA"
            ElseIf aChainTypeID = 1 Then '"JIS_B"
                tTable = "Chain_PowerRatingB"
            End If
        End If
        Dim tField As String
        Dim tSpeed As Double
        tField = getFieldNameForFieldNumber(tTable, aChainNumberID)
        tSpeed = aSpeed
        ' Here the rating comes back through bChainPowerRating, the first value slot.
        FetchRecords(tTable, tField, "RPM", aSpeed, False, bChainPowerRating, tSpeed, hChainPowerRating, eChainPowerRating, gChainPowerRating, jChainPowerRating)
        Select Case gChainPowerRating
            Case -1
            Case 1
                gChainPowerRating = GetInterpolForMiddleY1(bChainPowerRating, tSpeed, hChainPowerRating, eChainPowerRating, jChainPowerRating)
        End Select
        cChainPowerRating = gChainPowerRating
        bChainPowerRating = cChainPowerRating
        '*********************************************************
        Dim tempcpower As Double 'temporary chainpower
        Dim temp_NoOfTeeth_S1 As Double

        tempcpower = bChainPowerRating
        ' The tooth factor is (z/19)^1.08, as in the ANSI tooth factor table: 1 at 19 teeth, 1.35
        ' at 25 and 0.77 at 15.
        dChainPowerRating = (aNoOfTeeth_S1 / 19) ^ 1.08
        Out_ToothCorrectionFactor = dChainPowerRating
        If aNoOfStrands = 1 Then
            Out_MultipleStrandFactor = 1
        ElseIf aNoOfStrands = 2 Then
            Out_MultipleStrandFactor = 1.7
        ElseIf aNoOfStrands = 3 Then
            Out_MultipleStrandFactor = 2.5
        ElseIf aNoOfStrands = 4 Then
            Out_MultipleStrandFactor = 3.3
        End If
        ' Code 16 for a failed rating lookup; otherwise the same corrected-power comparison as the
        ' ANSI routine.
        If bChainPowerRating = 0 Or bChainPowerRating = -1 Then
            FailureNumber = 16
            FailureString = FailureString + CStr(FailureNumber) + "##"
        Else
            Out_CalCorrectedPower = bChainPowerRating * Out_ToothCorrectionFactor * Out_MultipleStrandFactor
            Out_CalCorrectedPower = Out_CalCorrectedPower * 0.746
            If Out_CalCorrectedPower < Out_DesignPower Then
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
        End If
    End Function
#End Region
#Region "Cal_Interpolation"
    ''' <summary>
    ''' Linear interpolation over the rows returned by iTempstr1, with column 0 as the key. Type 1
    ''' reads one value column (RangeID + 1) and blends between bracketing rows, using the point (0,
    ''' 0) below the first row. Type 2 also blends two value columns, weighted by where Val_Column
    ''' lies between iPP and iPN. A zero key or zero value ends early with the current yp, which is
    ''' 0 unless it has been set.
    ''' </summary>
    Private Function Cal_InterPolation(ByVal IPType As Int16, ByVal iTempstr1 As String, ByVal RangeID As Int32, ByVal Val_Column As Double, ByVal Val_Input As Double, ByVal iPP As Double, ByVal iPN As Double) As Double
        Dim xp_N1, xy_N1, xp_N, xy_N, xp_P, xy_P, xyn_P1, xyn_P As Double
        Dim prop_N, prop_P, prop_N1, prop_P1, prop_1 As Double
        Dim yy, yn1, y1, yn, y, y_1, xn1, xn, x1, x, x_1, yp, xp, yp1 As Double
        Dim M As Integer
        ' The input is formatted to a whole number before searching, so a chain speed of 4.04, for
        ' example, is looked up as 4.
        Val_Input = regionalObj.FormatNumber(Val_Input, "0")
        If IPType = 1 Then
            'Within the range of single list of data
            SqlCommand.Connection = rado
            SqlCommand.CommandText = iTempstr1
            DataAdapter1.SelectCommand = SqlCommand
            DataAdapter1.Fill(DataSet1)
            ' x1 is the first row's key; an input below it is interpolated against the origin.
            x1 = DataSet1.Tables(0).Rows(0).Item(0)
            For M = 0 To DataSet1.Tables(0).Rows.Count - 1
                x = DataSet1.Tables(0).Rows(M).Item(0)
                If x = 0 Then GoTo skipcallinter
                If Val_Input <= x1 Then

                    If Val_Input < x1 Then
                        x = x1
                        y = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                        If y = 0 Then GoTo skipcallinter
                        xn = 0
                        yn = 0
                        Exit For
                    ElseIf Val_Input = x1 Then
                        ' An exact match on a key returns that row's value directly.
                        yp = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                        GoTo skipcallinter
                    End If
                End If
                If Val_Input >= x1 Then
                    x_1 = x
                    If Val_Input < x_1 Then
                        x = x_1
                        y = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                        If y = 0 Then GoTo skipcallinter
                        xn = DataSet1.Tables(0).Rows(M).Item(0)
                        yn = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                        Exit For
                    ElseIf Val_Input = x_1 Then
                        yp = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                        GoTo skipcallinter
                    End If
                End If
            Next
            ' With prop_1 = (v − xn)/(x − v), the expression (y·prop_1 + yn)/(1 + prop_1) is the
            ' straight line through (xn, yn) and (x, y) evaluated at v. For example, with a first
            ' row of (100, 50), input 40 gives prop_1 0.667 and a result of 20.
            If (x > Val_Input) Then
                prop_1 = (Val_Input - xn) / (x - Val_Input)
                yp = (y * prop_1 + yn) / (1 + prop_1)
            ElseIf x = Val_Input Then
                yp = y
            End If
        ElseIf IPType = 2 Then
            'Values are not present of input variable,values are present for other variable for two input values
            SqlCommand.Connection = rado
            SqlCommand.CommandText = iTempstr1
            DataAdapter1.SelectCommand = SqlCommand
            DataAdapter1.Fill(DataSet1)
            'Assigning for the calculations purpose
            x1 = DataSet1.Tables(0).Rows(0).Item(0)
            ' Type 2 starts at the second row so each row can be paired with the one before it.
            For M = 1 To DataSet1.Tables(0).Rows.Count - 1
                x = DataSet1.Tables(0).Rows(0).Item(0)
                If Val_Input < x1 Then
                    If iPP = Val_Column Then
                        y = DataSet1.Tables(0).Rows(M).Item(RangeID)
                        yn = DataSet1.Tables(0).Rows(M - 1).Item(RangeID)
                        xn = 0
                        Exit For
                    ElseIf iPN = Val_Column Then
                        y = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                        yn = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                        xn = 0
                        Exit For
                    Else
                        y = (DataSet1.Tables(0).Rows(M).Item(RangeID + 1))
                        x = (DataSet1.Tables(0).Rows(M).Item(RangeID))
                        xn = 0
                        yp1 = (DataSet1.Tables(0).Rows(M - 1).Item(RangeID + 1))
                        xn1 = (DataSet1.Tables(0).Rows(M - 1).Item(RangeID))
                        ' Here prop_1 weighs Val_Column between iPP and iPN, and the same blend
                        ' form mixes the two value columns before the key interpolation at the
                        ' end.
                        prop_1 = (Val_Column - iPP) / (iPN - Val_Column)
                        yn = (yp1 * prop_1 + xn1) / (1 + prop_1)
                        y = (y * prop_1 + x) / (1 + prop_1)
                        Exit For
                    End If
                ElseIf Val_Input = x1 Then
                    If iPP = Val_Column Then
                        yp = (DataSet1.Tables(0).Rows(M).Item(RangeID))
                        GoTo skipcallinter
                    ElseIf iPN = Val_Column Then
                        yp = (DataSet1.Tables(0).Rows(M).Item(RangeID + 1))
                        GoTo skipcallinter
                    Else
                        yn = (DataSet1.Tables(0).Rows(M).Item(RangeID))
                        y = (DataSet1.Tables(0).Rows(M).Item(RangeID + 1))
                        prop_1 = (Val_Column - iPP) / (iPN - Val_Column)
                        yp = (y * prop_1 + yn) / (1 + prop_1)
                        GoTo skipcallinter
                    End If
                ElseIf Val_Input > x1 Then
                    x_1 = x
                    If Val_Input < x_1 Then
                        If iPP = Val_Column Then
                            x = x_1
                            y = DataSet1.Tables(0).Rows(M).Item(RangeID)
                            yn = DataSet1.Tables(0).Rows(M - 1).Item(RangeID)
                            xn = DataSet1.Tables(0).Rows(M - 1).Item(0)
                            Exit For
                        ElseIf iPN = Val_Column Then
                            x = x_1
                            y = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                            yn = DataSet1.Tables(0).Rows(M).Item(RangeID + 1)
                            xn = DataSet1.Tables(0).Rows(M).Item(0)
                            Exit For
                        Else
                            x = x_1
                            y = (DataSet1.Tables(0).Rows(M).Item(RangeID + 1))
                            x1 = (DataSet1.Tables(0).Rows(M).Item(RangeID))
                            xn = (DataSet1.Tables(0).Rows(M).Item(0))
                            yp1 = (DataSet1.Tables(0).Rows(M).Item(RangeID + 1))
                            xn1 = (DataSet1.Tables(0).Rows(M).Item(RangeID))
                            prop_1 = (Val_Column - iPP) / (iPN - Val_Column)
                            yn = (yp1 * prop_1 + xn1) / (1 + prop_1)
                            y = (y * prop_1 + x1) / (1 + prop_1)
                            Exit For
                        End If
                    ElseIf Val_Input = x_1 Then
                        If iPP = Val_Column Then
                            yp = DataSet1.Tables(0).Rows(M).Item(RangeID - 1)
                            GoTo skipcallinter
                        ElseIf iPN = Val_Column Then
                            yp = DataSet1.Tables(0).Rows(M).Item(RangeID)
                            GoTo skipcallinter
                        Else
                            yn = DataSet1.Tables(0).Rows(M).Item(RangeID - 1)
                            y = DataSet1.Tables(0).Rows(M).Item(RangeID)
                            prop_1 = (Val_Column - iPP) / (iPN - Val_Column)
                            yp = (y * prop_1 + yn) / (1 + prop_1)
                            GoTo skipcallinter
                        End If
                    End If
                End If
            Next
            ' When the loop ends with the key below the input, the input lies past the table and
            ' the result is 0.
            If x >= Val_Input Then
                prop_1 = (Val_Input - xn) / (x - Val_Input)
                yp = (y * prop_1 + yn) / (1 + prop_1)
            Else
                yp = 0
            End If
        End If
skipcallinter:
        Cal_InterPolation = yp
    End Function
#End Region
#Region "Criteria For Center Distance 1-2 and 1-3 as known parameter(1)"
    ''' <summary>
    ''' Three sprockets with all three distances known. It checks each pair's minimum distance
    ''' (codes 6, 7 and 8), checks the foul length, and computes the chain length around the
    ''' triangle and the whole (optionally even) link count. When making the count even adds a link,
    ''' it stretches the 1-3 or 2-3 distance through getCD_3. It reads the Out_ distances and
    ''' diameters, which hold the values the caller passes. It writes Out_ChainLength,
    ''' Out_NoOfChainLinks, the arcs of contact (through getChainLength_3) and the corrected
    ''' distance.
    ''' </summary>
    Public Function Criteria_1(ByVal t1StdChoosen As Int16, ByVal t1PitchDiameter_S1 As Double, ByVal t1PitchDiameter_S2 As Double, ByVal t1PitchDiameter_S3 As Double, _
                ByVal t1TipDiameter_S1 As Double, ByVal t1TipDiameter_S2 As Double, ByVal t1TipDiameter_S3 As Double, _
                ByVal t1CenterDistance12 As Double, ByVal t1CenterDistance13 As Double, ByVal t1CenterDistance23 As Double, _
                ByVal t1TrRatio12 As Double, ByVal t1TrRatio13 As Double, ByVal t1TrRatio23 As Double, _
                ByVal t1CDFlag13 As Int32, ByVal t1CDFlag23 As Int32, ByVal t1NoOfChainLinksFlag As Int16)
        Dim stemp As String
        Dim exp_D, dia_prod, dia_prodsqr As Double
        Dim sp_press As Double

        ' Each pair's minimum uses that pair's ratio and tip diameters; the 2-3 pair uses the
        ' diameter ratio of sprocket 3 to sprocket 2.
        MinCD_12 = MinimumCD_2(t1StdChoosen, t1TrRatio12, t1TipDiameter_S1, t1TipDiameter_S2)
        MinCD_13 = MinimumCD_2(t1StdChoosen, t1TrRatio13, t1TipDiameter_S1, t1TipDiameter_S3)
        MinCD_23 = MinimumCD_2(t1StdChoosen, t1TrRatio23, t1TipDiameter_S2, t1TipDiameter_S3)

        If Val(MinCD_12) > Val(t1CenterDistance12) Then
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        If Val(MinCD_13) > Val(t1CenterDistance13) Then
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        If Val(MinCD_23) > Val(t1CenterDistance23) Then
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        ' A foul length of -1 means the angles at sprockets 1 and 2 are both acute, and the length
        ' is computed straight away. Otherwise a foul length of 0, or one below half the tip
        ' diameter of sprocket 1, raises code 10. The chain length then keeps the 0 from
        ' ClearAllVariables, so the link count below is 0 too.
        FoulLength = getFoulLength(Out_CenterDistance_12, Out_CenterDistance_23, Out_CenterDistance_13)
        'check whether chain lenght is necessary or not
        If FoulLength = -1 Then
            Out_ChainLength = getChainLength_3(Out_CenterDistance_12, Out_CenterDistance_23, Out_CenterDistance_13, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3)
        ElseIf FoulLength = 0 Then
            FailureNumber = 10
            FailureString = FailureString + CStr(FailureNumber) + "##"
        ElseIf FoulLength <> 0 Then
            If FoulLength < t1TipDiameter_S1 / 2 Then
                FailureNumber = 10
                FailureString = FailureString + CStr(FailureNumber) + "##"
            Else
                Out_ChainLength = getChainLength_3(Out_CenterDistance_12, Out_CenterDistance_23, Out_CenterDistance_13, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3)
            End If
        End If

        Dim TempNoOfLinks, Out_NoOfChainLinks13, Out_NoOfChainLinks23 As Double
        Dim RN As Integer
        ' Whole link count from the length. The flag-1 branch makes it even by adding one link,
        ' for example 113 becomes 114.
        TempNoOfLinks = Out_ChainLength / Out_ChainPitch
        TempNoOfLinks = regionalObj.FormatNumber(TempNoOfLinks, "0")
        If (t1NoOfChainLinksFlag = 0) Then
            Out_NoOfChainLinks = TempNoOfLinks
        ElseIf (t1NoOfChainLinksFlag = 1) Then
            Math.DivRem(CInt(TempNoOfLinks), 2, RN)
            If RN = 1 Then
                Out_NoOfChainLinks = TempNoOfLinks + 1
            ElseIf RN = "0" Then
                Out_NoOfChainLinks = TempNoOfLinks
            End If
        End If
        ' Only an added link changes a distance. The first flag set, 1-3 before 2-3, selects the
        ' distance that getCD_3 stretches, and with neither flag set nothing is corrected. Without
        ' an added link, the corrected distance is the given one.
        If Out_NoOfChainLinks > TempNoOfLinks Then
            If t1CDFlag13 = 1 Then
                Out_CenterDistance_13 = Out_CenterDistance_13
                Out_CD13Corrected = getCD_3(Out_CenterDistance_12, Out_CenterDistance_23, Out_CenterDistance_13, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3, t1CDFlag13, t1CDFlag23, t1StdChoosen, MinCD_23, MinCD_13, Out_NoOfChainLinks, TempNoOfLinks, 1, t1TipDiameter_S1)
            ElseIf t1CDFlag23 = 1 Then
                Out_CenterDistance_23 = Out_CenterDistance_23
                Out_CD23Corrected = getCD_3(Out_CenterDistance_12, Out_CenterDistance_23, Out_CenterDistance_13, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3, t1CDFlag13, t1CDFlag23, t1StdChoosen, MinCD_23, MinCD_13, Out_NoOfChainLinks, TempNoOfLinks, 1, t1TipDiameter_S1)
            End If
        ElseIf Out_NoOfChainLinks = TempNoOfLinks Then
            If t1CDFlag13 = 1 Then
                Out_CD13Corrected = Out_CenterDistance_13
            ElseIf t1CDFlag23 = 1 Then
                Out_CD23Corrected = Out_CenterDistance_23
            End If
        End If
    End Function
#End Region
#Region "Criteria For Center Distance 2-3 and number of links as known parameter(2)"
    ''' <summary>
    ''' Three sprockets with the 1-2 and 1-3 distances and the link count known; the link count
    ''' arrives in t1CenterDistance23. It checks the two given distances against their minimums,
    ''' sets the 2-3 distance to its minimum, and computes the links needed there. Fewer given links
    ''' than needed raise code 11, more links stretch the 2-3 distance through getCD_3, and equal
    ''' counts keep the minimum. The result is then checked for foul length (code 10).
    ''' </summary>
    Public Function Criteria_2(ByVal t1StdChoosen As Int16, ByVal t1PitchDiameter_S1 As Double, ByVal t1PitchDiameter_S2 As Double, ByVal t1PitchDiameter_S3 As Double, _
                ByVal t1TipDiameter_S1 As Double, ByVal t1TipDiameter_S2 As Double, ByVal t1TipDiameter_S3 As Double, _
                ByVal t1CenterDistance12 As Double, ByVal t1CenterDistance13 As Double, ByVal t1CenterDistance23 As Double, _
                ByVal t1TrRatio12 As Double, ByVal t1TrRatio13 As Double, ByVal t1TrRatio23 As Double, ByVal t1CDFlag13 As Int32, ByVal t1CDFlag23 As Int32)
        Dim stemp As String
        Dim exp_D, dia_prod, dia_prodsqr As Double
        Dim sp_press As Double
        Dim TempNoOfLinks, chain_length As Double
        Dim RN As Integer
        MinCD_12 = MinimumCD_2(t1StdChoosen, t1TrRatio12, t1TipDiameter_S1, t1TipDiameter_S2)
        MinCD_13 = MinimumCD_2(t1StdChoosen, t1TrRatio13, t1TipDiameter_S1, t1TipDiameter_S3)
        MinCD_23 = MinimumCD_2(t1StdChoosen, t1TrRatio23, t1TipDiameter_S2, t1TipDiameter_S3)

        If Val(MinCD_12) > Val(t1CenterDistance12) Then
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        If Val(MinCD_13) > Val(t1CenterDistance13) Then
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        ' Starting the 2-3 distance at its minimum gives the shortest chain the layout allows, so
        ' the given link count must at least reach it.
        Out_CenterDistance_23 = MinCD_23
        Out_ChainLength = getChainLength_3(Out_CenterDistance_12, Out_CenterDistance_23, Out_CenterDistance_13, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3)
        TempNoOfLinks = Out_ChainLength / Out_ChainPitch
        TempNoOfLinks = regionalObj.FormatNumber(TempNoOfLinks, "0")
        Out_NoOfChainLinks = t1CenterDistance23
        If TempNoOfLinks > Out_NoOfChainLinks Then
            FailureNumber = 11
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        If Out_NoOfChainLinks > TempNoOfLinks Then
            ' The flags are forced so that getCD_3 always stretches the 2-3 distance here,
            ' whatever the caller asked for.
            t1CDFlag13 = 0
            t1CDFlag23 = 1
            Out_CenterDistance_13 = Out_CenterDistance_13
            Out_CD23Corrected = getCD_3(Out_CenterDistance_12, Out_CenterDistance_23, Out_CenterDistance_13, Out_PitchDiameter_S1, Out_PitchDiameter_S2, Out_PitchDiameter_S3, t1CDFlag13, t1CDFlag23, t1StdChoosen, MinCD_23, MinCD_13, Out_NoOfChainLinks, TempNoOfLinks, 1, t1TipDiameter_S1)
            ' getCD_3 returns 0 after its own foul failure, which has already raised code 10, so
            ' the foul check is repeated only for a real distance.
            If Out_CD23Corrected <> 0 Then
                FoulLength = getFoulLength(Out_CenterDistance_12, Out_CD23Corrected, Out_CenterDistance_13)
                If FoulLength <> -1 Then
                    If FoulLength = 0 Or FoulLength < t1TipDiameter_S1 / 2 Then
                        FailureNumber = 10
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                    End If
                End If
            End If
        ElseIf Out_NoOfChainLinks = TempNoOfLinks Then
            Out_CD23Corrected = Out_CenterDistance_23
            FoulLength = getFoulLength(Out_CenterDistance_12, Out_CD23Corrected, Out_CenterDistance_13)
            If FoulLength <> -1 Then
                If FoulLength = 0 Or FoulLength < t1TipDiameter_S1 / 2 Then
                    FailureNumber = 10
                    FailureString = FailureString + CStr(FailureNumber) + "##"
                End If
            End If
        End If
    End Function
#End Region
#Region "getFoulLength"
    ''' <summary>
    ''' Checks whether the chain span between two sprockets passes too close to the third. The law
    ''' of cosines gives the triangle's angles at sprockets 1, 2 and 3. A cosine above 1 returns 0.
    ''' If the angles at sprockets 1 and 2 are both acute it returns -1, meaning no check is needed.
    ''' Otherwise it returns the height from the right or obtuse vertex to the opposite side. For
    ''' example, 300, 500 and 400 for 1-2, 2-3 and 1-3 give 300·sin 53.13° = 240. It also stores the
    ''' result in FoulLength.
    ''' </summary>
    Public Function getFoulLength(ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double) As Double
        Dim rREt, FoulPointempty As Int32 'Return value
        Dim Angle_1, Angle_2, Angle_3, cosValue As Double
        rREt = 0
        ' Angle_1, at sprocket 1, lies opposite the 2-3 side. Each angle uses the same arctangent
        ' form of arccos as the two-sprocket arc step.
        cosValue = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))

        If cosValue > 1 Then
            rREt = 1
        End If
        Angle_1 = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
        cosValue = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))
        If cosValue > 1 Then
            rREt = 1
        End If
        Angle_2 = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
        cosValue = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))
        If cosValue > 1 Then
            rREt = 1
        End If
        Angle_3 = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
        ' The acute test is skipped once a cosine has exceeded 1, so such input returns 0, not -1.
        If rREt <> 1 Then
            If Angle_1 < 90 And Angle_2 < 90 Then
                rREt = -1
            End If
        End If

        If rREt = 0 Then
            ' CD_12·sin(angle at sprocket 2) is the height from sprocket 1 onto side 2-3, and
            ' CD_12·sin(angle at sprocket 1) is the height from sprocket 2 onto side 1-3.
            If Angle_1 >= 90 Then
                FoulLength = CD_12 * Math.Sin(Angle_2 * (PI / 180))
            End If
            If Angle_2 >= 90 Then
                FoulLength = CD_12 * Math.Sin(Angle_1 * (PI / 180))
            End If

        End If

        If rREt <> -1 Then
            If rREt = 0 Then
                getFoulLength = FoulLength
            ElseIf rREt = 1 Then
                getFoulLength = 0
            End If
        Else
            getFoulLength = -1
        End If
    End Function
#End Region
#Region "getChainLength_3-Belt"
    ''' <summary>
    ''' Chain length around three sprockets. The triangle angles at each sprocket and the tilt of
    ''' each straight span caused by unequal diameters give each sprocket's arc of contact, written
    ''' to Out_ArcOfContact_S1 to S3. The length is the three arcs (d/2 × arc in radians) plus the
    ''' three spans, each its distance times the cosine of its tilt. With equal diameters the tilts
    ''' vanish and the arcs add to 360°. For example, d 77.16 on a 300-400-500 triangle gives 242.4
    ''' + 1200 = 1442.4, about 113.6 links of pitch 12.7.
    ''' </summary>
    Public Function getChainLength_3(ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double, ByVal PitchDia_P1 As Double, ByVal PitchDia_P2 As Double, ByVal PitchDia_P3 As Double) As Double
        Dim Ang1_a, Ang1_b, Ang2_a, Ang2_b, Ang3_a, Ang3_b As Double
        Dim Gama1, Gama3, Gama2 As Double
        Dim cosValue As Double
        Dim arc_len1, arc_len2, arc_len3 As Double
        Dim len1, len2, len3 As Double
        Dim Total_len As Double
        Dim x_21, x_31 As Double
        Dim Ang2_21, Ang2_31 As Double
        ' A cosine of 1 or more sets the angle to 0 instead of taking the square root of a
        ' negative number.
        cosValue = Val(((CD_12 ^ 2 + CD_13 ^ 2) - (CD_23 ^ 2)) / (2 * CD_12 * CD_13))
        If cosValue < 1 Then
            Ang1_a = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
        Else
            Ang1_a = 0
        End If
        cosValue = Val(((CD_12 ^ 2 + CD_23 ^ 2) - (CD_13 ^ 2)) / (2 * CD_12 * CD_23))
        If cosValue < 1 Then
            Ang2_a = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
        Else
            Ang2_a = 0
        End If
        cosValue = Val(((CD_23 ^ 2) + (CD_13 ^ 2) - (CD_12 ^ 2)) / (2 * CD_23 * CD_13))
        If cosValue < 1 Then
            Ang3_a = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
            Ang3_b = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
        End If

        Dim xTemp2 As Double
        Dim Ang2_aTemp2 As Double
        ' The branches follow the order of the three pitch diameters, and each one adds or
        ' subtracts the three span tilts according to which sprocket of each pair is larger.
        If PitchDia_P2 >= PitchDia_P3 Then
            xTemp2 = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
            ' Math.Atan(x/√(1 − x²)) is arcsin x; diameters 153.79 and 77.16 at distance 500 give
            ' a span tilt of arcsin 0.0766 = 4.39°.
            Ang2_aTemp2 = Math.Atan(xTemp2 / Math.Sqrt(-xTemp2 * xTemp2 + 1)) * (180 / PI)
            If PitchDia_P1 >= PitchDia_P2 Then
                'sprocket(3) middle 
                'sprocket(1) closed angel
                'sprocket(2) opened angel
                x_21 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                Ang2_21 = Math.Atan(x_21 / Math.Sqrt(-x_21 * x_21 + 1)) * (180 / PI)
                If PitchDia_P3 >= PitchDia_P1 Then
                    'sprocket(3) closed angel
                    'sprocket(1) closed angel
                    'sprocket(2) opened angel
                    'sprocket(3)&sprocket(1)closed 
                    x_31 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                    Out_ArcOfContact_S1 = Val(180 - Ang2_21 - Ang1_a - Ang2_31)
                    Out_ArcOfContact_S2 = Val(180 + Ang2_21 - Ang2_a + Ang2_aTemp2)
                    Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a + Ang2_31 - Ang2_aTemp2)
                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    'sprocket(1)&sprocket(3)middle
                    x_31 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                    Out_ArcOfContact_S1 = Val(180 + Ang2_21 - Ang1_a + Ang2_31)
                    Out_ArcOfContact_S2 = Val(180 - Ang2_21 - Ang2_a + Ang2_aTemp2)
                    Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a - Ang2_31 - Ang2_aTemp2)
                End If
            ElseIf PitchDia_P2 > PitchDia_P1 Then
                'sprocket(3) middle 
                'sprocket(1) closed angel
                'sprocket(2) opened angel
                x_21 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                Ang2_21 = Math.Atan(x_21 / Math.Sqrt(-x_21 * x_21 + 1)) * (180 / PI)
                If PitchDia_P3 >= PitchDia_P1 Then
                    'sprocket(3) closed angel
                    'sprocket(1) closed angel
                    'sprocket(2) opened angel
                    'sprocket(3)&sprocket(1)closed
                    x_31 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                    Out_ArcOfContact_S1 = Val(180 - Ang2_21 - Ang1_a - Ang2_31)
                    Out_ArcOfContact_S2 = Val(180 + Ang2_21 - Ang2_a + Ang2_aTemp2)
                    Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a + Ang2_31 - Ang2_aTemp2)
                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    'sprocket(1)&sprocket(3)middle
                    x_31 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                    Out_ArcOfContact_S1 = Val(180 - Ang2_21 - Ang1_a + Ang2_31)
                    Out_ArcOfContact_S2 = Val(180 + Ang2_21 - Ang2_a + Ang2_aTemp2)
                    Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a - Ang2_31 - Ang2_aTemp2)
                End If
            End If
        ElseIf PitchDia_P2 < PitchDia_P3 Then
            xTemp2 = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
            Ang2_aTemp2 = Math.Atan(xTemp2 / Math.Sqrt(-xTemp2 * xTemp2 + 1)) * (180 / PI)
            If PitchDia_P1 >= PitchDia_P2 Then
                'sprocket(3) middle 
                'sprocket(1) closed angel
                'sprocket(2) opened angel
                x_21 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                Ang2_21 = Math.Atan(x_21 / Math.Sqrt(-x_21 * x_21 + 1)) * (180 / PI)
                If PitchDia_P3 >= PitchDia_P1 Then
                    'sprocket(3) closed angel
                    'sprocket(1) closed angel
                    'sprocket(2) opened angel
                    'sprocket(3)&sprocket(1)closed
                    x_31 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                    Out_ArcOfContact_S1 = Val(180 + Ang2_21 - Ang1_a - Ang2_31)
                    Out_ArcOfContact_S2 = Val(180 - Ang2_21 - Ang2_a - Ang2_aTemp2)
                    Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a + Ang2_31 + Ang2_aTemp2)
                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    'sprocket(1)&sprocket(3)middle
                    x_31 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                    Out_ArcOfContact_S1 = Val(180 + Ang2_21 - Ang1_a + Ang2_31)
                    Out_ArcOfContact_S2 = Val(180 - Ang2_21 - Ang2_a - Ang2_aTemp2)
                    Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a - Ang2_31 + Ang2_aTemp2)
                End If
            ElseIf PitchDia_P2 > PitchDia_P1 Then
                'sprocket(3) middle 
                'sprocket(1) closed angel
                'sprocket(2) opened angel
                x_21 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                Ang2_21 = Math.Atan(x_21 / Math.Sqrt(-x_21 * x_21 + 1)) * (180 / PI)
                If PitchDia_P3 >= PitchDia_P1 Then
                    'sprocket(3) closed angel
                    'sprocket(1) closed angel
                    'sprocket(2) opened angel
                    'sprocket(3)&sprocket(1)closed
                    x_31 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                    Out_ArcOfContact_S1 = Val(180 - Ang2_21 - Ang1_a - Ang2_31)
                    Out_ArcOfContact_S2 = Val(180 + Ang2_21 - Ang2_a - Ang2_aTemp2)
                    Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a + Ang2_31 + Ang2_aTemp2)
                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    'sprocket(1)&sprocket(3)middle
                End If
            End If
        End If
        '----------------
        len1 = Val(((PitchDia_P1 / 2) * (Out_ArcOfContact_S1 * (PI / 180))))
        len2 = Val(((PitchDia_P2 / 2) * (Out_ArcOfContact_S2 * (PI / 180))))
        len3 = Val(((PitchDia_P3 / 2) * (Out_ArcOfContact_S3 * (PI / 180))))

        Dim len4, len5, len6 As Double
        ' Each straight span is its center distance times the cosine of its tilt; for example, 500
        ' at 4.39° gives 498.5.
        len4 = Val(CD_12 * Math.Cos((Ang2_21) * (PI / 180)))
        len5 = Val(CD_23 * Math.Cos((Ang2_aTemp2) * (PI / 180)))
        len6 = Val(CD_13 * Math.Cos((Ang2_31) * (PI / 180)))

        getChainLength_3 = Val(len1 + len2 + len3 + len4 + len5 + len6)
    End Function
#End Region
#Region "getCD_3"
    ''' <summary>
    ''' Stretches the 1-3 distance (CD13Flag 1), or otherwise the 2-3 distance (CD23Flag 1), in
    ''' steps of 0.1 until the chain needs more links than dOut_NoofChainLinks, then returns that
    ''' distance. Each pass recomputes the triangle angles and checks the foul length; a failed
    ''' check raises code 10 and returns 0. It then rebuilds the arcs and spans as getChainLength_3
    ''' does and divides the length by the pitch. When the target is not above CalNoOfLinks, the
    ''' chosen distance is returned unchanged.
    ''' </summary>
    Public Function getCD_3(ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double, ByVal PitchDia_P1 As Double, ByVal PitchDia_P2 As Double, ByVal PitchDia_P3 As Double, _
                            ByVal CD13Flag As Int32, ByVal CD23Flag As Int32, ByVal dStdchoosen As Int16, ByVal dMinCD_12 As Double, ByVal dMinCD_13 As Double, ByVal dOut_NoofChainLinks As Double, ByVal CalNoOfLinks As Double, ByVal CriteriaFlag As Int32, ByVal dTipDiameter_S1 As Double) As Double
        Dim Ang1_a, Ang1_b, Ang2_a, Ang2_b, Ang3_a, Ang3_b As Double
        Dim Gama1, Gama3, Gama2 As Double
        Dim cosValue As Double
        Dim arc_len1, arc_len2, arc_len3 As Double
        Dim len1, len2, len3 As Double
        Dim Total_len As Double
        Dim x_21, x_31 As Double
        Dim Ang2_21, Ang2_31 As Double
        If dOut_NoofChainLinks > CalNoOfLinks Then
            ' The loop runs while the target link count is at least the computed one, so it ends
            ' once the computed count passes the target. The returned distance includes that last
            ' pass's 0.1 step.
            While dOut_NoofChainLinks >= CalNoOfLinks
                cosValue = Val(((CD_12 ^ 2 + CD_13 ^ 2) - (CD_23 ^ 2)) / (2 * CD_12 * CD_13))
                If cosValue < 1 Then
                    Ang1_a = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
                Else
                    Ang1_a = 0
                End If
                If cosValue < 1 Then
                    cosValue = Val(((CD_12 ^ 2 + CD_23 ^ 2) - (CD_13 ^ 2)) / (2 * CD_12 * CD_23))
                Else
                    Ang2_a = 0
                End If
                Ang2_a = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
                cosValue = Val(((CD_23 ^ 2) + (CD_13 ^ 2) - (CD_12 ^ 2)) / (2 * CD_23 * CD_13))
                If cosValue < 1 Then
                    Ang3_a = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
                    Ang3_b = (Math.Atan(-cosValue / Math.Sqrt(-cosValue * cosValue + 1)) + 2 * Math.Atan(1)) * (180 / PI)
                End If
                ' The foul check runs on each trial distance, so a stretch that brings the span
                ' within half the tip diameter of sprocket 1 ends the search with 0.
                FoulLength = getFoulLength(CD_12, CD_23, CD_13)
                If FoulLength <> -1 Then
                    If FoulLength = 0 Or FoulLength < dTipDiameter_S1 / 2 Then
                        FailureNumber = 10
                        FailureString = FailureString + CStr(FailureNumber) + "##"
                        getCD_3 = 0
                        Exit Function
                    End If
                End If
                Dim xTemp2 As Double
                Dim Ang2_aTemp2 As Double
                If PitchDia_P2 >= PitchDia_P3 Then
                    xTemp2 = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
                    Ang2_aTemp2 = Math.Atan(xTemp2 / Math.Sqrt(-xTemp2 * xTemp2 + 1)) * (180 / PI)
                    If PitchDia_P1 >= PitchDia_P2 Then
                        'sprocket(3) middle 
                        'sprocket(1) closed angel
                        'sprocket(2) opened angel
                        x_21 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                        Ang2_21 = Math.Atan(x_21 / Math.Sqrt(-x_21 * x_21 + 1)) * (180 / PI)
                        If PitchDia_P3 >= PitchDia_P1 Then
                            'sprocket(3) closed angel
                            'sprocket(1) closed angel
                            'sprocket(2) opened angel
                            'sprocket(3)&sprocket(1)closed
                            x_31 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                            Out_ArcOfContact_S1 = Val(180 - Ang2_21 - Ang1_a - Ang2_31)
                            Out_ArcOfContact_S2 = Val(180 + Ang2_21 - Ang2_a + Ang2_aTemp2)
                            Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a + Ang2_31 - Ang2_aTemp2)
                        ElseIf PitchDia_P3 < PitchDia_P1 Then
                            'sprocket(1)&sprocket(3)middle
                            x_31 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                            Out_ArcOfContact_S1 = Val(180 + Ang2_21 - Ang1_a + Ang2_31)
                            Out_ArcOfContact_S2 = Val(180 - Ang2_21 - Ang2_a + Ang2_aTemp2)
                            Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a - Ang2_31 - Ang2_aTemp2)
                        End If
                    ElseIf PitchDia_P2 > PitchDia_P1 Then
                        'sprocket(3) middle 
                        'sprocket(1) closed angel
                        'sprocket(2) opened angel
                        x_21 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                        Ang2_21 = Math.Atan(x_21 / Math.Sqrt(-x_21 * x_21 + 1)) * (180 / PI)
                        If PitchDia_P3 >= PitchDia_P1 Then
                            'sprocket(3) closed angel
                            'sprocket(1) closed angel
                            'sprocket(2) opened angel
                            'sprocket(3)&sprocket(1)closed
                            x_31 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                            Out_ArcOfContact_S1 = Val(180 - Ang2_21 - Ang1_a - Ang2_31)
                            Out_ArcOfContact_S2 = Val(180 + Ang2_21 - Ang2_a + Ang2_aTemp2)
                            Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a + Ang2_31 - Ang2_aTemp2)
                        ElseIf PitchDia_P3 < PitchDia_P1 Then
                            'sprocket(1)&sprocket(3)middle
                            x_31 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                            Out_ArcOfContact_S1 = Val(180 - Ang2_21 - Ang1_a + Ang2_31)
                            Out_ArcOfContact_S2 = Val(180 + Ang2_21 - Ang2_a + Ang2_aTemp2)
                            Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a - Ang2_31 - Ang2_aTemp2)
                        End If
                    End If
                ElseIf PitchDia_P2 < PitchDia_P3 Then
                    xTemp2 = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
                    Ang2_aTemp2 = Math.Atan(xTemp2 / Math.Sqrt(-xTemp2 * xTemp2 + 1)) * (180 / PI)
                    If PitchDia_P1 >= PitchDia_P2 Then
                        'sprocket(3) middle 
                        'sprocket(1) closed angel
                        'sprocket(2) opened angel
                        x_21 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                        Ang2_21 = Math.Atan(x_21 / Math.Sqrt(-x_21 * x_21 + 1)) * (180 / PI)
                        '*****************
                        If PitchDia_P3 >= PitchDia_P1 Then
                            'sprocket(3) closed angel
                            'sprocket(1) closed angel
                            'sprocket(2) opened angel
                            'sprocket(3)&sprocket(1)closed
                            x_31 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                            Out_ArcOfContact_S1 = Val(180 + Ang2_21 - Ang1_a - Ang2_31)
                            Out_ArcOfContact_S2 = Val(180 - Ang2_21 - Ang2_a - Ang2_aTemp2)
                            Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a + Ang2_31 + Ang2_aTemp2)
                        ElseIf PitchDia_P3 < PitchDia_P1 Then
                            'sprocket(1)&sprocket(3)middle
                            x_31 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                            Out_ArcOfContact_S1 = Val(180 + Ang2_21 - Ang1_a + Ang2_31)
                            Out_ArcOfContact_S2 = Val(180 - Ang2_21 - Ang2_a - Ang2_aTemp2)
                            Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a - Ang2_31 + Ang2_aTemp2)
                        End If
                    ElseIf PitchDia_P2 > PitchDia_P1 Then
                        'sprocket(3) middle 
                        'sprocket(1) closed angel
                        'sprocket(2) opened angel
                        x_21 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                        Ang2_21 = Math.Atan(x_21 / Math.Sqrt(-x_21 * x_21 + 1)) * (180 / PI)
                        If PitchDia_P3 >= PitchDia_P1 Then
                            'sprocket(3) closed angel
                            'sprocket(1) closed angel
                            'sprocket(2) opened angel
                            'sprocket(3)&sprocket(1)closed
                            x_31 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            Ang2_31 = Math.Atan(x_31 / Math.Sqrt(-x_31 * x_31 + 1)) * (180 / PI)
                            Out_ArcOfContact_S1 = Val(180 - Ang2_21 - Ang1_a - Ang2_31)
                            Out_ArcOfContact_S2 = Val(180 + Ang2_21 - Ang2_a - Ang2_aTemp2)
                            Out_ArcOfContact_S3 = Val(Ang1_a + Ang2_a + Ang2_31 + Ang2_aTemp2)
                        ElseIf PitchDia_P3 < PitchDia_P1 Then
                            'sprocket(1)&sprocket(3)middle
                        End If
                    End If
                End If
                '----------------
                len1 = Val(((PitchDia_P1 / 2) * (Out_ArcOfContact_S1 * (PI / 180))))
                len2 = Val(((PitchDia_P2 / 2) * (Out_ArcOfContact_S2 * (PI / 180))))
                len3 = Val(((PitchDia_P3 / 2) * (Out_ArcOfContact_S3 * (PI / 180))))

                Dim len4, len5, len6 As Double
                len4 = Val(CD_12 * Math.Cos((Ang2_21) * (PI / 180)))
                len5 = Val(CD_23 * Math.Cos((Ang2_aTemp2) * (PI / 180)))
                len6 = Val(CD_13 * Math.Cos((Ang2_31) * (PI / 180)))

                ' The link count here is not formatted to a whole number, so a fractional count is
                ' compared with the whole target. Each step adds roughly 0.1/p links (about 0.008
                ' for p 12.7), since the stretched side appears once in the loop.
                CalNoOfLinks = Val(len1 + len2 + len3 + len4 + len5 + len6) / Out_ChainPitch
                If (CD13Flag = 1) Then
                    CD_13 = CD_13 + 0.1
                ElseIf (CD23Flag = 1) Then
                    CD_23 = CD_23 + 0.1
                End If
            End While
            ' Returns the stepped distance for whichever flag was set; 1-3 wins when both are.
            If (CD13Flag = 1) Then
                getCD_3 = CD_13
            ElseIf (CD23Flag = 1) Then
                getCD_3 = CD_23
            End If
        Else
            If (CD13Flag = 1) Then
                getCD_3 = CD_13
            ElseIf (CD23Flag = 1) Then
                getCD_3 = CD_23
            End If
        End If
    End Function
#End Region
End Module
