' Sizes a toothed belt drive with two or three pulleys. From the load inputs and either tooth
' counts or speed ratios it works out pitch diameters, the belt tooth count, a standard belt
' length read from SQLite tables, corrected centre distances, arcs of contact, belt forces, and a
' load or power-rating check. Calculate opens the connection, hands the work to prepSyncBelts_CD_2
' or prepSyncBelts_CD_3, and then has GetOutputsAll copy the results into the output structure;
' the three-pulley path also runs Criteria_1 or Criteria_2, which use getFoulLength, getCBL_3 and
' getCD_3 for the triangle of centre distances. Every intermediate and result value lives in
' module-level fields that these routines write and read in turn, so the call order matters.
' Problems are not thrown: each one is appended to FailureString as a numeric code followed by
' "##" and returned with the results.
Imports System.Data.SQLite
Imports SEERCommon

Module SyncBeltsC
    ''' <summary>
    ''' Calculate replaces these two helpers with fresh instances each time it starts and sets them
    ''' to Nothing in its Finally block, so regionalObj.FormatNumber can only be reached while a
    ''' Calculate call is in progress.
    ''' </summary>
    Dim dbObj As New SEERDataBaseClass("DTSEERV19")
    Dim regionalObj As New SEERReginalSetttingsClass("DTSEERV19")
    ''' <summary>
    ''' Every query in the module goes through this one connection. Calculate fills it from
    ''' OpenConnection and then closes and clears it when it finishes, so getBteeth,
    ''' getPreviousBTeeth and getStdCBL only find an open connection when they are called during a
    ''' Calculate run.
    ''' </summary>
    Dim rado As New SQLiteConnection
    Dim DataAdapter1 As New SQLiteDataAdapter
    Dim DataSet1 As New DataSet()
    Dim SqlCommand As New SQLiteCommand
    Dim DataAdapter2 As New SQLiteDataAdapter
    Dim DataSet2 As New DataSet()
    Dim SqlCommand2 As New SQLiteCommand

    ''' <summary>
    ''' This constant is used for pitch diameters, power and torque, and degree-to-radian
    ''' conversions. Some formulas instead use the literal 6.283, and the literal 57.29577951308232,
    ''' which is 180 divided by PI and turns radians into degrees.
    ''' </summary>
    Const PI As Double = 3.141592653589793
    ''' <summary>
    ''' These hold the minimum centre distance for each pulley pair. The two-pulley routine sets
    ''' MinCD_12, and Criteria_1 and Criteria_2 set all three and pass MinCD_13 and MinCD_23 on to
    ''' getCD_3.
    ''' </summary>
    Dim MinCD_12 As Double
    Dim MinCD_13 As Double
    Dim MinCD_23 As Double
    ''' <summary>
    ''' Only the StdChoosen 4 branches set this value, and it is the base for out_PowerRating in
    ''' those branches.
    ''' </summary>
    Dim TransmissionCapacity As Double
    ''' <summary>
    ''' getBeltType sets these two values and the index fields below for each section group.
    ''' </summary>
    Dim Temp_BeltMass As Double
    Dim Temp_CentrifugalForce As Double
    Dim Temp_TableLoad As Double
    Private str1 As String
    Private str2 As String
    Private str3 As String
    ''' <summary>
    ''' Tempstr1 holds the SQL text of the most recent query. getStdCBL builds its query in
    ''' Tempstr2, and because Tempstr2 is a module field, its text carries over between calls.
    ''' </summary>
    Private Tempstr1 As String
    Private Tempstr2 As String
    Private Tempstr3 As String
    Private BeltType As String
    ''' <summary>
    ''' In the two-pulley routine, X is the pitch-diameter difference divided by twice the centre
    ''' distance; it is the cosine that fixes the arc of contact.
    ''' </summary>
    Private X As Double
    ''' <summary>
    ''' This holds the latest result of getFoulLength. Criteria_1, Criteria_2 and getCD_3 all read
    ''' it after their own calls, so each call overwrites what the previous caller saw.
    ''' </summary>
    Private FoulLength As Double
    ''' <summary>
    ''' Calculate clears both values, and after that the code only appends to them. FailureNumber
    ''' holds just the latest code, while FailureString keeps every code in order, each followed by
    ''' "##". For example, a too-short centre distance followed by an overload reads "1##4##".
    ''' </summary>
    Private FailureNumber As Integer
    Private FailureString As String
    ''' <summary>
    ''' The calculation routines write every result into these out_ fields, and GetOutputsAll reads
    ''' them. Nothing resets them between Calculate calls, so any field that a branch does not
    ''' assign carries its value over from the previous run. The third-pulley fields in a two-pulley
    ''' run are one example.
    ''' </summary>
    Private out_Speed_P1 As Double
    Private out_Speed_P2 As Double
    Private out_Speed_P3 As Double
    Private out_Torque_P1 As Double
    Private out_Torque_P2 As Double
    Private out_Torque_P3 As Double
    Private out_ArcOfContact_P1 As Double
    Private out_ArcOfContact_P2 As Double
    Private out_ArcOfContact_P3 As Double
    Private out_NoOfTeeth_P1 As Double
    Private out_NoOfTeeth_P2 As Double
    Private out_NoOfTeeth_P3 As Double
    Private out_PitchDiameter_P1 As Double
    Private out_PitchDiameter_P2 As Double
    Private out_PitchDiameter_P3 As Double
    Private out_OutsideDiameter_P1 As Double
    Private out_OutsideDiameter_P2 As Double
    Private out_OutsideDiameter_P3 As Double
    ''' <summary>
    ''' out_CenterDistance_* hold the distances the design works with, either given or found by a
    ''' search. out_CD*Corrected hold the distance reached by stepping until the geometry fits the
    ''' chosen standard belt.
    ''' </summary>
    Private out_CenterDistance_12 As Double
    Private out_CenterDistance_13 As Double
    Private out_CenterDistance_23 As Double
    Private out_CD12Corrected As Double
    Private out_CD13Corrected As Double
    Private out_CD23Corrected As Double
    ''' <summary>
    ''' BeltIndex selects the column of SynBelt_teeth for the current section, and MaxBeltTeeth is
    ''' the largest belt tooth count allowed. getBeltType sets both, so it must run before getBteeth
    ''' or before any limit check that compares against MaxBeltTeeth.
    ''' </summary>
    Dim BeltIndex As Integer
    Dim PulleyIndex As Integer
    Dim MaxBeltTeeth As Double
    Dim MaxPulleyTeeth As Double
    ''' <summary>
    ''' This is taken from column 12 of the last matching belt-dimension row, and it scales the
    ''' per-length figure behind the centrifugal force.
    ''' </summary>
    Dim BeltMaterialDensity As Double
    Private out_BeltPitch As Double
    Private out_BTAngle As Double
    Private out_BTHeight As Double
    Private out_BTotalHeight As Double
    Private out_BTTopWidth As Double
    Private out_BTTopFilletRadius As Double
    Private out_BTRootFilletRadius As Double
    Private out_PTGrooveBottomWidth As Double
    Private out_PTGrooveDepth As Double
    Private out_PTGrooveAngle As Double
    Private out_PTInsideRootRadius As Double
    Private out_PTOutsideRoothRadius As Double
    Private out_PNomWidth As Double
    Private out_PFlangedWidth As Double
    Private out_PUnFlangedWidth As Double
    ''' <summary>
    ''' out_CalBeltTeeth is the belt tooth count the geometry needs, usually a fraction.
    ''' out_NoOfBeltTeeth is the standard count chosen for it, or a count derived directly from a
    ''' given designation.
    ''' </summary>
    Private out_CalBeltTeeth As Double
    Private out_StdBeltTeeth As Double
    Private out_CalPulleyTeeth As Double
    Private out_StdPulleyTeeth As Double
    Private out_NoOfBeltTeeth As Double
    ''' <summary>
    ''' out_BeltPitchLength is the calculated tooth count times the pitch, and
    ''' out_stdBeltPitchLength is the standard tooth count times the pitch.
    ''' </summary>
    Private out_BeltPitchLength As Double
    Private out_stdBeltPitchLength As Double
    ''' <summary>
    ''' This is an Integer, so assigning a Double to it rounds the value; Visual Basic rounds a half
    ''' to the nearest even whole number.
    ''' </summary>
    Private out_BeltDesignation As Integer
    Private out_TrRatio_12 As Double
    Private out_TrRatio_13 As Double
    Private out_InputPower As Double
    Private out_DesignPower As Double
    Private out_PowerRating As Double
    Private out_TangentialForce As Double
    Private out_CentrifugalForce As Double
    Private out_TotalTensileForce As Double
    Private out_circumferetialVelocity As Double
    Private out_StrengthCheck As Boolean
    Private out_TableLoad As Double
    Private out_AllowableLoad As Double
    Private out_CalculatedLoad As Double
    Private out_BLenCorrFactor As Double
    Private out_RatioFactor As Double
    Private out_TeethInMesh As Double
    Private out_TeethInMeshFactor As Double
    Private out_WidthFactor As Double
    Dim i As Int16
    Dim Ret As Double

    ''' <summary>
    ''' Entry point. Opens the connection for the chosen standard, runs the two- or three-pulley
    ''' routine and packs the module fields into the output structure. Parameter meaning depends on
    ''' the flags. With DMethodFlag 0, the P2 and P3 tooth counts travel in the ratio slots of the
    ''' prep routines. In three-pulley runs with DCriteriaFlag 1, BeltDesignation travels in the
    ''' CenterDistance23 slot. A NoOfPulleys other than 2 or 3 runs no calculation and only packs
    ''' what the fields hold. Any exception is caught, and the function then returns the default
    ''' value of its result type with failure 8 added to the codes already found.
    ''' </summary>
    Public Function Calculate(ByVal DCriteriaFlag As Int16, ByVal DMethodFlag As Int16,
                              ByVal LoadFlag As Int16, ByVal Power As Double, ByVal Torque As Double,
                              ByVal Speed As Double, ByVal Efficiency As Double, ByVal ServiceFactor As Double,
                              ByVal SectionID As Int16, ByVal TrRatio12 As Double, ByVal TrRatio13 As Double,
                              ByVal NoOfTeeth_P1 As Double, ByVal NoOfTeeth_P2 As Double, ByVal NoOfTeeth_P3 As Double,
                              ByVal CenterDistance12 As Double, ByVal CenterDistance13 As Double, ByVal CenterDistance23 As Double,
                              ByVal NoOfPulleys As Int16, ByVal stdChoosen As Integer, ByVal CDFlag13 As Integer,
                              ByVal CDFlag23 As Integer, ByVal BeltDesignation As Integer, ByVal MountingHD_1 As Double, ByVal MountingHD_2 As Double,
                               ByVal MountingHD_3 As Double) As clsSyncBeltsC.Struct_SyncBeltsOutputs
        ' Each call builds new regional and database helpers under the same settings name and
        ' opens the database for stdChoosen before any table is read.
        Try
            regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERDataBaseClass("DTSEERV19")
            rado = dbObj.OpenConnection(stdChoosen)
            ' Only the failure codes start empty for each call; every out_ field keeps its value
            ' from the last run until a branch overwrites it.
            FailureString = ""
            FailureNumber = 0
            ' With no connection, Exit Try jumps to Finally and the function ends without a
            ' Return, so it gives the default result with no failure code at all.
            If IsNothing(rado) Then
                If Not IsNothing(rado) AndAlso rado.State = ConnectionState.Open Then
                    rado.Close()
                End If

                Exit Try
            End If
            ' For two pulleys, all four flag combinations call the same routine and differ only in
            ' what goes into its ratio slot: NoOfTeeth_P2 when DMethodFlag is 0, or TrRatio12 when
            ' it is 1. Flag values other than 0 and 1 match no branch, so nothing is calculated.
            If NoOfPulleys = 2 Then
                If DCriteriaFlag = 0 And DMethodFlag = 0 Then
                    prepSyncBelts_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency,
                                             ServiceFactor, SectionID, NoOfTeeth_P1, NoOfTeeth_P2, CenterDistance12, BeltDesignation)

                ElseIf DCriteriaFlag = 1 And DMethodFlag = 0 Then
                    prepSyncBelts_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency,
                                             ServiceFactor, SectionID, NoOfTeeth_P1, NoOfTeeth_P2, CenterDistance12, BeltDesignation)

                ElseIf DCriteriaFlag = 0 And DMethodFlag = 1 Then
                    prepSyncBelts_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency,
                                             ServiceFactor, SectionID, NoOfTeeth_P1, TrRatio12, CenterDistance12, BeltDesignation)

                ElseIf DCriteriaFlag = 1 And DMethodFlag = 1 Then
                    prepSyncBelts_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency,
                                              ServiceFactor, SectionID, NoOfTeeth_P1, TrRatio12, CenterDistance12, BeltDesignation)

                End If

            ElseIf NoOfPulleys = 3 Then
                ' For three pulleys, the ratio slots carry either the P2 and P3 tooth counts or
                ' TrRatio12 and TrRatio13. When DCriteriaFlag is 1, the CenterDistance23 slot
                ' carries BeltDesignation instead of a distance.
                If DCriteriaFlag = 0 And DMethodFlag = 0 Then

                    Ret = prepSyncBelts_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency,
                                             ServiceFactor, SectionID, NoOfTeeth_P1, NoOfTeeth_P2, NoOfTeeth_P3, CenterDistance12,
                                             CenterDistance13, CenterDistance23, CDFlag13, CDFlag23)

                ElseIf DCriteriaFlag = 1 And DMethodFlag = 0 Then

                    Ret = prepSyncBelts_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency,
                                             ServiceFactor, SectionID, NoOfTeeth_P1, NoOfTeeth_P2, NoOfTeeth_P3, CenterDistance12,
                                             CenterDistance13, BeltDesignation, CDFlag13, CDFlag23)

                ElseIf DCriteriaFlag = 0 And DMethodFlag = 1 Then

                    Ret = prepSyncBelts_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency,
                                             ServiceFactor, SectionID, NoOfTeeth_P1, TrRatio12, TrRatio13, CenterDistance12,
                                             CenterDistance13, CenterDistance23, CDFlag13, CDFlag23)

                ElseIf DCriteriaFlag = 1 And DMethodFlag = 1 Then

                    Ret = prepSyncBelts_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency,
                                             ServiceFactor, SectionID, NoOfTeeth_P1, TrRatio12, TrRatio13, CenterDistance12,
                                             CenterDistance13, BeltDesignation, CDFlag13, CDFlag23)

                End If

            End If
            Dim objStruct As clsSyncBeltsC.Struct_SyncBeltsOutputs
            ' GetOutputsAll runs last because it appends the mounting-hub failures (14, 15, 16) to
            ' the codes already found and copies the final FailureString into the structure.
            objStruct = GetOutputsAll(MountingHD_1, MountingHD_2, MountingHD_3, NoOfPulleys)

            Return objStruct

        Catch ex As Exception
            ' A calculation that throws is reported as failure 8, "The inputs are not valid."
            Calculate.Struct_FailureString = FailureString & 8 & "##"
        Finally
            ' The Finally block runs after a Return, after an exception or after Exit Try, so the
            ' connection is closed on every path that opened it.
            If Not IsNothing(rado) AndAlso rado.State = ConnectionState.Open Then
                rado.Close()
            End If
            ' Once these are cleared, a helper called outside a Calculate run has no connection
            ' and no regional object to work with.
            rado = Nothing
            regionalObj = Nothing
            dbObj = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Works out a two-pulley drive and leaves every result in module fields; it returns nothing.
    ''' With cDMethodFlag 0, cTrRatio12 carries the P2 tooth count; with 1, it carries the speed
    ''' ratio. With cDCriteriaFlag 0, the centre distance is given and checked; with 1, the belt
    ''' designation is given and the distance is searched for.
    ''' </summary>
    Public Function prepSyncBelts_CD_2(ByVal StdChoosen As Int16, ByVal cDCriteriaFlag As Int16, ByVal cDMethodFlag As Int16, ByVal cLoadFlag As Int16, ByVal cPower As Double, ByVal cTorque As Double, ByVal cSpeed As Double, ByVal cEfficiency As Double, ByVal cServiceFactor As Double, ByVal cSectionID As Int16, ByVal cNoOfTeeth_P1 As Double, ByVal cTrRatio12 As Double, ByVal cCenterDistance12 As Double, ByVal cBeltDesignation As Integer)
        ' These locals hide the module fields of the same names, so each run fills a fresh adapter
        ' and data set instead of adding rows to tables left over from an earlier run.
        Dim DataAdapter1 As New SQLiteDataAdapter
        Dim BeltThkabovePCD As Double
        Dim Btanbeta As Double
        Dim e As Double
        Dim Bltc As Double
        Dim L0 As Double
        Dim Y As Double
        Dim psi As Double
        Dim H_P As Double
        Dim V_b As Double
        Dim q As Double
        Dim MaxBelttensileForce As Double
        Dim H_b0 As Double
        Dim H_b2 As Double
        Dim H_t0 As Double
        Dim H_t2 As Double
        Dim DataSet1 As New DataSet()
        Dim SqlCommand As New SQLiteCommand
        Dim SqlCommand2 As New SQLiteCommand
        Dim DataAdapter2 As New SQLiteDataAdapter
        Dim DataSet2 As New DataSet()

        ' LoadFlag says which of power, torque and speed is unknown: 0 derives power from speed
        ' and torque, 1 derives torque from power and speed, and 2 derives speed from power and
        ' torque. Any other value leaves out_InputPower and out_DesignPower as they were.
        If cLoadFlag = 0 Then
            ' Example: a speed of 1000 and a torque of 10 give 2 × PI × 1000 × 10 / 60000 = 1.047.
            ' With a service factor of 1.5, the design power is 1.571.
            cPower = (2 * PI * cSpeed * cTorque) / 60000
            out_InputPower = cPower
            ' Val on the Double returns it as is, with no round-trip through culture text.
            out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 1 Then
            out_InputPower = cPower
            ' The recomputed torque stays local; the torques reported later are worked out again
            ' from cPower and the pulley speeds.
            cTorque = cPower * 60000 / (2 * PI * cSpeed)
            out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 2 Then
            out_InputPower = cPower
            ' The solved speed becomes out_Speed_P1 below. A zero torque makes it infinite, and
            ' GetOutputsAll later reports such a value as 0.
            cSpeed = cPower * 60000 / (2 * PI * cTorque)
            out_DesignPower = Val(cPower * cServiceFactor)
        End If

        ' getBeltType returns the type code and, as a side effect, sets BeltIndex and MaxBeltTeeth
        ' for the section. getBteeth and the tooth-limit check below depend on those values.
        BeltType = getBeltType(StdChoosen, cSectionID)

        Tempstr1 = "select * from SyncBelt_BeltDimensions where B_Des= @BDes"
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        SqlCommand.Parameters.Clear()
        SqlCommand.Parameters.AddWithValue("@BDes", BeltType)
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        ' Each matching row overwrites the fields, so the last row wins; when no row matches, the
        ' fields keep their earlier values. Columns are read by position, so the table's column
        ' order is part of the contract. A DBNull cell throws on conversion and ends in
        ' Calculate's failure 8.
        For i As Integer = 0 To DataSet1.Tables(0).Rows.Count - 1 Step 1
            out_BeltPitch = DataSet1.Tables(0).Rows(i)(1)
            out_TableLoad = DataSet1.Tables(0).Rows(i)(2)

            ' Section 4 chooses the root fillet radius column by the P1 tooth count: 15 to 18
            ' teeth (the bounds are exclusive) take column 3, and any other count takes column 4.
            If cSectionID = 4 Then
                If cNoOfTeeth_P1 > 14 And cNoOfTeeth_P1 < 19 Then
                    out_BTRootFilletRadius = DataSet1.Tables(0).Rows(i)(3)
                Else
                    out_BTRootFilletRadius = DataSet1.Tables(0).Rows(i)(4)
                End If
            Else
                out_BTRootFilletRadius = DataSet1.Tables(0).Rows(i)(3)
            End If

            out_BTTopFilletRadius = DataSet1.Tables(0).Rows(i)(5)
            out_BTHeight = DataSet1.Tables(0).Rows(i)(6)

            ' Section 0 chooses between two top-width and angle column pairs by the P1 tooth
            ' count: 11 to 22 teeth take columns 7 and 10, and any other count takes columns 8 and
            ' 11.
            If cSectionID = 0 Then
                If cNoOfTeeth_P1 > 10 And cNoOfTeeth_P1 < 23 Then
                    out_BTTopWidth = DataSet1.Tables(0).Rows(i)(7)
                    out_BTAngle = DataSet1.Tables(0).Rows(i)(10)
                Else
                    out_BTTopWidth = DataSet1.Tables(0).Rows(i)(8)
                    out_BTAngle = DataSet1.Tables(0).Rows(i)(11)
                End If

            Else
                out_BTTopWidth = DataSet1.Tables(0).Rows(i)(7)
                out_BTAngle = DataSet1.Tables(0).Rows(i)(10)
            End If

            out_BTotalHeight = DataSet1.Tables(0).Rows(i)(9)
            BeltMaterialDensity = DataSet1.Tables(0).Rows(i)(12)
        Next i

        ' The second query reuses the same command object. Its parameters are cleared and bound
        ' again, and it is filled through its own adapter and data set.
        Tempstr1 = "select * from SyncBelt_PulleyDimensions where B_Des= @BDes"
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        SqlCommand.Parameters.Clear()
        SqlCommand.Parameters.AddWithValue("@BDes", BeltType)
        DataAdapter2.SelectCommand = SqlCommand
        DataAdapter2.Fill(DataSet2)
        For i As Integer = 0 To DataSet2.Tables(0).Rows.Count - 1 Step 1
            out_PTInsideRootRadius = DataSet2.Tables(0).Rows(i)(1)
            out_PTOutsideRoothRadius = DataSet2.Tables(0).Rows(i)(2)
            out_PTGrooveBottomWidth = DataSet2.Tables(0).Rows(i)(3)
            out_PTGrooveDepth = DataSet2.Tables(0).Rows(i)(4)
            out_PTGrooveAngle = DataSet2.Tables(0).Rows(i)(5)
            ' BeltThkabovePCD is local. Here it is subtracted from the pitch diameters to give the
            ' outside diameters; the three-pulley routine also uses it as the margin in the
            ' minimum distances.
            BeltThkabovePCD = DataSet2.Tables(0).Rows(i)(6)
            out_PNomWidth = DataSet2.Tables(0).Rows(i)(7)
            out_PFlangedWidth = DataSet2.Tables(0).Rows(i)(8)
            out_PUnFlangedWidth = DataSet2.Tables(0).Rows(i)(9)
        Next i

        ' Btanbeta is the tooth height times the tangent of half the tooth angle, with the angle
        ' converted from degrees. For a height of 2 and an angle of 40 it is 2 × tan 20° = 0.728.
        ' It is added to the minimum centre distance and recomputed the same way for the section
        ' term further down.
        Btanbeta = out_BTHeight * Math.Tan((out_BTAngle / 2) * (PI / 180))
        ' In this branch both tooth counts and the centre distance are given, so the routine only
        ' checks the distance and then fits a standard belt to it.
        If cDCriteriaFlag = 0 And cDMethodFlag = 0 Then
            out_NoOfTeeth_P1 = cNoOfTeeth_P1
            out_NoOfTeeth_P2 = cTrRatio12

            ' Pitch diameter is tooth count × pitch / PI; 20 teeth at a pitch of 5.08 give 32.34.
            out_PitchDiameter_P1 = (out_NoOfTeeth_P1 * out_BeltPitch) / PI
            out_PitchDiameter_P2 = (out_NoOfTeeth_P2 * out_BeltPitch) / PI

            out_CenterDistance_12 = cCenterDistance12

            ' Since both diameters scale with the same pitch, this ratio equals z2 / z1; 40 and 20
            ' teeth give 2.
            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1

            ' Minimum distance = 0.55 × (d1 + d2) + Btanbeta. Btanbeta is set above from the tooth
            ' height and angle. Example: 32.34 + 64.68 = 97.02, and × 0.55 gives 53.36 before
            ' Btanbeta is added.
            MinCD_12 = 0.55 * (out_PitchDiameter_P1 + out_PitchDiameter_P2) + Btanbeta
            ' Val on these Doubles leaves the numbers unchanged. A minimum above the given
            ' distance records code 1, but the calculation carries on with the given distance.
            If Val(MinCD_12) > Val(cCenterDistance12) Then
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If

            ' Belt tooth count = 2C / p + (z1 + z2) / 2 + ((z2 − z1) / 2π)² × p / C. With C 150, p
            ' 5.08, z1 20 and z2 40, this is 59.06 + 30 + 0.34 = 89.40 teeth, a pitch length of
            ' 454.2.
            out_CalBeltTeeth = 2 * cCenterDistance12 / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / (2 * PI)) ^ 2 * (out_BeltPitch / cCenterDistance12)
            out_BeltPitchLength = out_CalBeltTeeth * out_BeltPitch
            ' getBteeth picks the nearest standard count from the section's column. With listed
            ' counts 80, 90 and 100, the count 89.40 becomes 90. It returns 0 when no standard
            ' count can be chosen.
            out_NoOfBeltTeeth = getBteeth(BeltIndex, out_CalBeltTeeth)
            ' Designation = teeth × pitch / 25.4 × 10, stored in an Integer and so rounded.
            ' Example: 100 × 5.08 = 508, which gives 200. The standard length is teeth × pitch,
            ' 508.
            out_BeltDesignation = (out_NoOfBeltTeeth * out_BeltPitch) / 25.4 * 10
            out_stdBeltPitchLength = out_NoOfBeltTeeth * out_BeltPitch


            ' The limit is tested on the calculated count, not the standard one. When it is
            ' exceeded, no distance correction runs and out_CD12Corrected keeps its earlier value.
            If out_CalBeltTeeth > MaxBeltTeeth Then
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            ElseIf out_CalBeltTeeth > out_NoOfBeltTeeth Then

                ' A needed count above the standard one means the distance is too long for that
                ' belt, so it is lowered in 0.01 steps. The count is recomputed before each step,
                ' so the final out_CD12Corrected lies one step past the first distance whose count
                ' fell below the standard. This search writes 6.283 where the first count used 2 ×
                ' PI.
                out_CalBeltTeeth = 2 * cCenterDistance12 / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / 6.283) ^ 2 * (out_BeltPitch / cCenterDistance12)
                out_CD12Corrected = cCenterDistance12
                Do While out_CalBeltTeeth >= out_NoOfBeltTeeth
                    out_CalBeltTeeth = 2 * out_CD12Corrected / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / 6.283) ^ 2 * (out_BeltPitch / out_CD12Corrected)
                    out_CD12Corrected = out_CD12Corrected - 0.01
                Loop

            ElseIf out_CalBeltTeeth < out_NoOfBeltTeeth Then
                ' A needed count below the standard raises the distance in 0.01 steps until the
                ' count passes the standard, again ending one step beyond. When the count equals
                ' the standard exactly, neither loop runs and out_CD12Corrected is not assigned in
                ' this branch.
                out_CalBeltTeeth = 2 * cCenterDistance12 / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / 6.283) ^ 2 * (out_BeltPitch / cCenterDistance12)
                out_CD12Corrected = cCenterDistance12
                Do While out_CalBeltTeeth <= out_NoOfBeltTeeth
                    out_CalBeltTeeth = 2 * out_CD12Corrected / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / 6.283) ^ 2 * (out_BeltPitch / out_CD12Corrected)
                    out_CD12Corrected = out_CD12Corrected + 0.01
                Loop
            End If
        ElseIf cDCriteriaFlag = 1 And cDMethodFlag = 0 Then

            ' Here the belt designation is given instead of a distance, so the cCenterDistance12
            ' argument is not read; the distance comes from the search below.
            out_NoOfTeeth_P1 = cNoOfTeeth_P1
            out_NoOfTeeth_P2 = cTrRatio12

            out_PitchDiameter_P1 = (out_NoOfTeeth_P1 * out_BeltPitch) / PI
            out_PitchDiameter_P2 = (out_NoOfTeeth_P2 * out_BeltPitch) / PI

            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1
            out_BeltDesignation = cBeltDesignation

            ' This inverts the designation formula: designation 200 at pitch 5.08 gives 200 × 25.4
            ' / 50.8 = 100 teeth. The result is not rounded, so a designation that does not match
            ' a whole count gives a fractional tooth count.
            out_NoOfBeltTeeth = (out_BeltDesignation * 25.4) / (10 * out_BeltPitch)

            ' The minimum distance here is not compared with any input. It is the starting point
            ' for the upward search.
            MinCD_12 = 0.55 * (out_PitchDiameter_P1 + out_PitchDiameter_P2) + Btanbeta

            out_CalBeltTeeth = 2 * MinCD_12 / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / (2 * PI)) ^ 2 * (out_BeltPitch / MinCD_12)

            ' Code 3 means that even at the minimum distance the geometry needs more teeth than
            ' the given belt has. No distance is set then, so out_CenterDistance_12 keeps its
            ' earlier value for the arc calculation below.
            If out_NoOfBeltTeeth < out_CalBeltTeeth Then
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            Else
                ' The search starts at the minimum and rises in 0.01 steps until the needed count
                ' exceeds the given one. The loop runs at least once, and it ends one step beyond
                ' the first distance that passed. Both out_CD12Corrected and out_CenterDistance_12
                ' receive that distance.
                out_CD12Corrected = MinCD_12
                Do While out_NoOfBeltTeeth >= out_CalBeltTeeth
                    out_CalBeltTeeth = 2 * out_CD12Corrected / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / (2 * PI)) ^ 2 * (out_BeltPitch / out_CD12Corrected)
                    out_CD12Corrected = out_CD12Corrected + 0.01
                Loop
                out_CenterDistance_12 = out_CD12Corrected
            End If

        ElseIf cDCriteriaFlag = 0 And cDMethodFlag = 1 Then

            ' With a speed ratio given, z2 = z1 × ratio, which may be fractional; 20 teeth at a
            ' ratio of 2.5 give 50. out_TrRatio_12 keeps the given ratio here rather than taking
            ' it from the diameters.
            out_TrRatio_12 = cTrRatio12

            out_NoOfTeeth_P1 = cNoOfTeeth_P1
            out_NoOfTeeth_P2 = out_NoOfTeeth_P1 * out_TrRatio_12

            out_PitchDiameter_P1 = (out_NoOfTeeth_P1 * out_BeltPitch) / PI
            out_PitchDiameter_P2 = (out_NoOfTeeth_P2 * out_BeltPitch) / PI


            out_CenterDistance_12 = cCenterDistance12

            MinCD_12 = 0.55 * (out_PitchDiameter_P1 + out_PitchDiameter_P2) + Btanbeta
            If Val(MinCD_12) > Val(cCenterDistance12) Then
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If

            ' From here on, the branch follows the same count, standard selection, limit check and
            ' 0.01-step correction as the teeth-given branch, using the derived z2.
            out_CalBeltTeeth = 2 * cCenterDistance12 / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / (2 * PI)) ^ 2 * (out_BeltPitch / cCenterDistance12)
            out_BeltPitchLength = out_CalBeltTeeth * out_BeltPitch
            out_NoOfBeltTeeth = getBteeth(BeltIndex, out_CalBeltTeeth)
            out_BeltDesignation = (out_NoOfBeltTeeth * out_BeltPitch) / 25.4 * 10
            out_stdBeltPitchLength = out_NoOfBeltTeeth * out_BeltPitch

            If out_CalBeltTeeth > MaxBeltTeeth Then
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            ElseIf out_CalBeltTeeth > out_NoOfBeltTeeth Then

                out_CalBeltTeeth = 2 * cCenterDistance12 / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / 6.283) ^ 2 * (out_BeltPitch / cCenterDistance12)
                out_CD12Corrected = cCenterDistance12
                Do While out_CalBeltTeeth >= out_NoOfBeltTeeth
                    out_CalBeltTeeth = 2 * out_CD12Corrected / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / 6.283) ^ 2 * (out_BeltPitch / out_CD12Corrected)
                    out_CD12Corrected = out_CD12Corrected - 0.01
                Loop

            ElseIf out_CalBeltTeeth < out_NoOfBeltTeeth Then
                out_CalBeltTeeth = 2 * cCenterDistance12 / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / 6.283) ^ 2 * (out_BeltPitch / cCenterDistance12)
                out_CD12Corrected = cCenterDistance12
                Do While out_CalBeltTeeth <= out_NoOfBeltTeeth
                    out_CalBeltTeeth = 2 * out_CD12Corrected / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / 6.283) ^ 2 * (out_BeltPitch / out_CD12Corrected)
                    out_CD12Corrected = out_CD12Corrected + 0.01
                Loop
            End If

        ElseIf cDCriteriaFlag = 1 And cDMethodFlag = 1 Then
            out_TrRatio_12 = cTrRatio12

            out_NoOfTeeth_P1 = cNoOfTeeth_P1
            out_NoOfTeeth_P2 = out_NoOfTeeth_P1 * out_TrRatio_12

            out_PitchDiameter_P1 = (out_NoOfTeeth_P1 * out_BeltPitch) / PI
            out_PitchDiameter_P2 = (out_NoOfTeeth_P2 * out_BeltPitch) / PI

            ' Recomputing the ratio from the diameters returns the given ratio, apart from
            ' floating-point rounding, because both diameters scale with their tooth counts.
            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1
            out_BeltDesignation = cBeltDesignation

            out_NoOfBeltTeeth = (out_BeltDesignation * 25.4) / (10 * out_BeltPitch)

            MinCD_12 = 0.55 * (out_PitchDiameter_P1 + out_PitchDiameter_P2) + Btanbeta

            out_CalBeltTeeth = 2 * MinCD_12 / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / (2 * PI)) ^ 2 * (out_BeltPitch / MinCD_12)

            If out_NoOfBeltTeeth < out_CalBeltTeeth Then
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            Else
                out_CD12Corrected = MinCD_12
                Do While out_NoOfBeltTeeth >= out_CalBeltTeeth
                    out_CalBeltTeeth = 2 * out_CD12Corrected / out_BeltPitch + (out_NoOfTeeth_P1 + out_NoOfTeeth_P2) / 2 + ((out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / (2 * PI)) ^ 2 * (out_BeltPitch / out_CD12Corrected)
                    out_CD12Corrected = out_CD12Corrected + 0.01
                Loop
                out_CenterDistance_12 = out_CD12Corrected
            End If

        End If

        ' X uses out_CenterDistance_12: the given distance when cDCriteriaFlag is 0, and the
        ' searched distance when it is 1. It does not use out_CD12Corrected. Taking the positive
        ' difference means P1 always receives the arc of 180° or less, whichever pulley is larger.
        If out_PitchDiameter_P2 >= out_PitchDiameter_P1 Then
            X = (out_PitchDiameter_P2 - out_PitchDiameter_P1) / (2 * out_CenterDistance_12)
        Else
            X = (out_PitchDiameter_P1 - out_PitchDiameter_P2) / (2 * out_CenterDistance_12)
        End If

        If X < 1 Then
            ' atan(−X / √(1 − X²)) + 2·atan(1) equals arccos X, and the factor turns it into
            ' degrees, so the arc is 2·arccos X. Example: d1 32.34, d2 64.68 and C 150 give X =
            ' 0.1078, arccos 83.81°, an arc of 167.6. Rounding with "0" makes that 168, and the P2
            ' arc becomes 192.
            out_ArcOfContact_P1 = 2 * ((Math.Atan(-X / Math.Sqrt(-X * X + 1)) + 2 * Math.Atan(1)) * 57.29577951308232)
            out_ArcOfContact_P1 = regionalObj.FormatNumber((out_ArcOfContact_P1), "0")
            out_ArcOfContact_P2 = 360 - out_ArcOfContact_P1
        Else
            ' X of 1 or more means the diameter difference is at least twice the centre distance,
            ' which has no arc, so both arcs are set to 0.
            out_ArcOfContact_P1 = 0
            out_ArcOfContact_P2 = 0
        End If

        out_Speed_P1 = cSpeed
        ' The P2 speed is the P1 speed divided by the ratio; a zero ratio gives Infinity, which
        ' GetOutputsAll reports as 0.
        out_Speed_P2 = Val(out_Speed_P1 / out_TrRatio_12)

        ' Torque = power × 60000 / (2 × PI × speed). This inverts the power formula, so a power of
        ' 1.047 at 1000 gives 10 back.
        out_Torque_P1 = (cPower * 60000) / (2 * PI * out_Speed_P1)
        out_Torque_P2 = (cPower * 60000) / (2 * PI * out_Speed_P2)

        ' v = PI × d1 × n1 / 60000. For d1 32.34 and n1 1000, this is 1.693.
        out_circumferetialVelocity = PI * out_PitchDiameter_P1 * out_Speed_P1 / 60000

        ' The outside diameter is the pitch diameter less BeltThkabovePCD, rounded to two decimals
        ' through regionalObj.FormatNumber.
        out_OutsideDiameter_P1 = regionalObj.FormatNumber((out_PitchDiameter_P1 - BeltThkabovePCD), "0.00")
        out_OutsideDiameter_P2 = regionalObj.FormatNumber((out_PitchDiameter_P2 - BeltThkabovePCD), "0.00")

        'Calculating Density of Belt
        Y = out_BeltPitch * out_BTHeight
        Btanbeta = out_BTHeight * Math.Tan((out_BTAngle / 2) * (PI / 180))
        ' e = 0.5 × h × (p − top width − 2 × Btanbeta), and Bltc = (p × h − e) × 10⁻⁶. Example: p
        ' 5.08, h 2, top width 1.5 and Btanbeta 0.728 give Y 10.16, e 2.124, and Bltc 8.036 ×
        ' 10⁻⁶.
        e = 0.5 * out_BTHeight * (out_BeltPitch - out_BTTopWidth - 2 * Btanbeta)
        Bltc = Val(((Y - e) * (10 ^ -6)))

        ' Leaves before L0 would be 0. The force, rating and load fields are cleared first.
        If out_NoOfBeltTeeth = 0 Then
            out_TangentialForce = 0
            out_CentrifugalForce = 0
            out_TotalTensileForce = 0
            out_PowerRating = 0
            out_AllowableLoad = 0
            out_CalculatedLoad = 0
            Exit Function
        End If
        ' L0 is the standard belt length, tooth count × pitch, scaled by 10⁻³.
        L0 = out_NoOfBeltTeeth * out_BeltPitch * (10 ^ -3)

        ' The tooth count cancels between these two lines, so the per-length figure is
        ' BeltMaterialDensity × Bltc × out_PNomWidth / out_BeltPitch, whatever belt length is
        ' chosen.
        MaxBelttensileForce = Val(BeltMaterialDensity * Bltc * out_PNomWidth * out_NoOfBeltTeeth * (10 ^ -3))
        MaxBelttensileForce = Val(MaxBelttensileForce / L0)

        ' The factors 6.283 and 6283 cancel to 1/1000, leaving z1 × p × n1 / 60000. That equals PI
        ' × d1 × n1 / 60000 above, because d1 = z1 × p / PI: 20 × 5.08 × 1000 / 60000 = 1.693.
        out_circumferetialVelocity = Val(Val(6.283 * out_Speed_P1 / 60) * out_BeltPitch * (out_NoOfTeeth_P1) / 6283)
        ' Only an infinite velocity takes the else branch; for example, LoadFlag 2 with zero
        ' torque makes the speed, and so the velocity, infinite. A NaN velocity passes this test.
        If Double.IsInfinity(out_circumferetialVelocity) = False Then
            ' Tangential force = 1000 × input power / v. A power of 1.047 at v = 1.693 gives
            ' 618.5, and the centrifugal force below is the per-length figure times v².
            out_TangentialForce = Val((1000 * out_InputPower) / (out_circumferetialVelocity))
            out_CentrifugalForce = Val(MaxBelttensileForce * (out_circumferetialVelocity) ^ 2)

            If Double.IsInfinity(out_CentrifugalForce) = False Then
                out_TotalTensileForce = Val(out_TangentialForce + out_CentrifugalForce)
            Else
                out_CentrifugalForce = 0
                out_TotalTensileForce = Val(out_TangentialForce + out_CentrifugalForce)
                FailureNumber = 13
                FailureString = FailureString & FailureNumber & "##"
            End If
        Else
            out_circumferetialVelocity = 0
            out_CentrifugalForce = 0
            out_TotalTensileForce = Val(out_TangentialForce + out_CentrifugalForce)
            FailureNumber = 13
            FailureString = FailureString & FailureNumber & "##"
        End If

        ' StdChoosen 1, 2 and 3 take the load check with out_AllowableLoad. StdChoosen 4 takes the
        ' power-rating check. Any other value runs neither check.
        If StdChoosen = 1 Or StdChoosen = 2 Or StdChoosen = 3 Then

            Dim Wb As Double
            ' Wb is chosen by exact equality with the pitch read from the table. A pitch not in
            ' this list leaves Wb at 0, and the width factor then divides by zero.
            If out_BeltPitch = 2.032 Then
                Wb = 6.4
            ElseIf out_BeltPitch = 3.175 Then
                Wb = 6.4
            ElseIf out_BeltPitch = 5.08 Then
                Wb = 9.5
            ElseIf out_BeltPitch = 9.525 Then
                Wb = 25.4
            ElseIf out_BeltPitch = 12.7 Then
                Wb = 76.2
            ElseIf out_BeltPitch = 22.225 Then
                Wb = 101.6
            ElseIf out_BeltPitch = 31.75 Then
                Wb = 127
            End If
            ' The width factor is (width / Wb) raised to the power 1.14. A width of 19.1 over a Wb
            ' of 9.5 gives 2.011^1.14 = 2.217, and equal widths give 1.
            out_WidthFactor = ((out_PNomWidth / Wb) ^ 1.14 * 1)
            ' This form uses out_CD12Corrected, the stepped distance, together with the literal
            ' 19.7380445. For z1 20, z2 40, p 5.08 and a distance of 150, it gives 10 − 2032 /
            ' 2960.7 = 9.31 teeth in mesh.
            out_TeethInMesh = out_NoOfTeeth_P1 / 2 - (out_BeltPitch * out_NoOfTeeth_P1 * (out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / (19.7380445 * out_CD12Corrected))

            ' Below 6 teeth in mesh, the factor loses 0.2 per missing tooth: 4 teeth give 0.6 and
            ' 1 tooth gives 0. Fewer than 1 gives a negative factor.
            If Val(out_TeethInMesh) >= 6 Then
                out_TeethInMeshFactor = 1

            Else
                out_TeethInMeshFactor = 1 - 0.2 * (6 - out_TeethInMesh)

            End If

            ' The bands leave gaps (1.24–1.25, 1.74–1.75, 2.49–2.5, 3.49–3.5), and a ratio below 1
            ' takes the first band. A ratio such as 1.245 leaves out_RatioFactor from the previous
            ' run.
            If out_TrRatio_12 <= 1.24 Then
                out_RatioFactor = 0
            ElseIf out_TrRatio_12 >= 1.25 And out_TrRatio_12 <= 1.74 Then
                out_RatioFactor = 0.1
            ElseIf out_TrRatio_12 >= 1.75 And out_TrRatio_12 <= 2.49 Then
                out_RatioFactor = 0.2
            ElseIf out_TrRatio_12 >= 2.5 And out_TrRatio_12 <= 3.49 Then
                out_RatioFactor = 0.3
            ElseIf out_TrRatio_12 >= 3.5 Then
                out_RatioFactor = 0.4
            End If

            ' A centrifugal force of zero, which is how the non-finite paths above leave it, skips
            ' the check and clears both loads.
            If out_CentrifugalForce <> 0 Then

                ' Allowable = table load × width factor, and calculated = tangential force ×
                ' (service factor + ratio factor). With a tangential force of 618.5, a service
                ' factor of 1.5 and a ratio of 2 (factor 0.2), the calculated load is 1051.5. A
                ' table load of 400 with a width factor of 2.217 allows 886.8, so code 4 is
                ' recorded.
                out_AllowableLoad = Val(out_TableLoad * out_WidthFactor)
                out_CalculatedLoad = Val(out_TangentialForce * (cServiceFactor + out_RatioFactor))

                If out_CalculatedLoad >= out_AllowableLoad Then
                    FailureNumber = 4
                    FailureString = FailureString & FailureNumber & "##"
                    Exit Function
                End If
            Else
                out_AllowableLoad = 0
                out_CalculatedLoad = 0
            End If


        ElseIf StdChoosen = 4 Then

            If Double.IsInfinity(out_CentrifugalForce) = False Then
                ' Capacity grows with pitch diameter and speed and with the margin of table load
                ' over centrifugal force. If the centrifugal force exceeds the table load,
                ' capacity turns negative, and any positive design power then fails the rating
                ' check.
                TransmissionCapacity = 0.5236 * out_PitchDiameter_P1 * out_Speed_P1 * (out_TableLoad - out_CentrifugalForce) * (10 ^ -7)
                out_TotalTensileForce = Val(out_TangentialForce + out_CentrifugalForce)
            Else
                out_CentrifugalForce = 0
                TransmissionCapacity = 0
                FailureNumber = 13
                FailureString = FailureString & FailureNumber & "##"
            End If

            ' Widths are matched exactly against this list. A nominal width not listed keeps the
            ' width factor from the previous run.
            If out_PNomWidth = 6.4 Then
                out_WidthFactor = 0.15
            ElseIf out_PNomWidth = 7.9 Then
                out_WidthFactor = 0.21
            ElseIf out_PNomWidth = 9.5 Then
                out_WidthFactor = 0.28
            ElseIf out_PNomWidth = 12.7 Then
                out_WidthFactor = 0.42
            ElseIf out_PNomWidth = 19.1 Then
                out_WidthFactor = 0.71
            ElseIf out_PNomWidth = 25.4 Then
                out_WidthFactor = 1
            ElseIf out_PNomWidth = 38.1 Then
                out_WidthFactor = 1.56
            ElseIf out_PNomWidth = 50.8 Then
                out_WidthFactor = 2.14
            ElseIf out_PNomWidth = 76.2 Then
                out_WidthFactor = 3.36
            ElseIf out_PNomWidth = 101.6 Then
                out_WidthFactor = 4.76
            ElseIf out_PNomWidth = 127 Then
                out_WidthFactor = 6.15
            End If
            ' Here the teeth in mesh come from the arc of contact instead of the distance formula:
            ' 20 teeth on a 168° arc give 20 × 168 / 360 = 9.33.
            out_TeethInMesh = out_NoOfTeeth_P1 * (out_ArcOfContact_P1 / 360)

            If Val(out_TeethInMesh) >= 6 Then
                out_TeethInMeshFactor = 1

            Else
                out_TeethInMeshFactor = 1 - 0.2 * (6 - out_TeethInMesh)

            End If


            ' The rating is capacity × width factor × teeth-in-mesh factor, and it is compared
            ' with the design power just below.
            out_PowerRating = TransmissionCapacity * out_WidthFactor * out_TeethInMeshFactor
            ' This rating failure is appended as 13, the code also used above for a non-finite
            ' force.
            If out_DesignPower >= out_PowerRating Then
                FailureNumber = 13
                FailureString = FailureString & FailureNumber & "##"
                Exit Function
            End If

        End If
    End Function
    ''' <summary>
    ''' Three-pulley version of the same flow. It reads the same tables, fixes the tooth counts and
    ''' diameters according to the flags, then hands the geometry to Criteria_1 (all distances
    ''' given, one corrected) or Criteria_2 (designation given, CD23 searched) before computing
    ''' speeds, torques, forces and the rating check. When cDCriteriaFlag is 1, cCenterDistance23
    ''' carries the belt designation.
    ''' </summary>
    Public Function prepSyncBelts_CD_3(ByVal StdChoosen As Int16, ByVal cDCriteriaFlag As Int16, ByVal cDMethodFlag As Int16, ByVal cLoadFlag As Int16, ByVal cPower As Double, ByVal cTorque As Double, ByVal cSpeed As Double, ByVal cEfficiency As Double, ByVal cServiceFactor As Double, ByVal cSectionID As Int16, ByVal cNoOfTeeth_P1 As Double, ByVal cTrRatio12 As Double, ByVal cTrRatio13 As Double, ByVal cCenterDistance12 As Double, ByVal cCenterDistance13 As Double, ByVal cCenterDistance23 As Double, ByVal cCDFlag13 As Integer, ByVal cCDFlag23 As Integer) As Integer
        Dim DataAdapter1 As New SQLiteDataAdapter
        Dim BeltThkabovePCD As Double
        Dim Btanbeta As Double
        Dim e As Double
        Dim Bltc As Double
        Dim L0 As Double
        Dim Y As Double
        Dim psi As Double
        Dim H_P As Double
        Dim V_b As Double
        Dim q As Double
        Dim MaxBelttensileForce As Double
        Dim H_b0 As Double
        Dim H_b2 As Double
        Dim H_t0 As Double
        Dim H_t2 As Double
        Dim DataSet1 As New DataSet()
        Dim SqlCommand As New SQLiteCommand
        Dim DataAdapter2 As New SQLiteDataAdapter
        Dim DataSet2 As New DataSet()

        ' The LoadFlag handling is the same as in prepSyncBelts_CD_2, including leaving the power
        ' fields untouched for unknown flag values.
        If cLoadFlag = 0 Then
            cPower = 2 * PI * cSpeed * cTorque / 60000
            out_InputPower = cPower
            out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 1 Then
            out_InputPower = cPower
            cTorque = cPower * 60000 / (2 * PI * cSpeed)
            out_DesignPower = Val(cPower * cServiceFactor)
        ElseIf cLoadFlag = 2 Then
            out_InputPower = cPower
            cSpeed = cPower * 60000 / (2 * PI * cTorque)
            out_DesignPower = Val(cPower * cServiceFactor)
        End If

        BeltType = getBeltType(StdChoosen, cSectionID)

        ' These are the same two lookups, with the same column positions and the same P1
        ' tooth-count choices for sections 0 and 4, as in the two-pulley routine.
        Tempstr1 = "select * from SyncBelt_BeltDimensions where B_Des= @BDes"
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        SqlCommand.Parameters.Clear()
        SqlCommand.Parameters.AddWithValue("@BDes", BeltType)
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        For i As Integer = 0 To DataSet1.Tables(0).Rows.Count - 1 Step 1
            out_BeltPitch = DataSet1.Tables(0).Rows(i)(1)
            out_TableLoad = DataSet1.Tables(0).Rows(i)(2)

            If cSectionID = 4 Then
                If cNoOfTeeth_P1 > 14 And cNoOfTeeth_P1 < 19 Then
                    out_BTRootFilletRadius = DataSet1.Tables(0).Rows(i)(3)
                Else
                    out_BTRootFilletRadius = DataSet1.Tables(0).Rows(i)(4)
                End If
            Else
                out_BTRootFilletRadius = DataSet1.Tables(0).Rows(i)(3)
            End If

            out_BTTopFilletRadius = DataSet1.Tables(0).Rows(i)(5)
            out_BTHeight = DataSet1.Tables(0).Rows(i)(6)

            If cSectionID = 0 Then
                If cNoOfTeeth_P1 > 10 And cNoOfTeeth_P1 < 23 Then
                    out_BTTopWidth = DataSet1.Tables(0).Rows(i)(7)
                    out_BTAngle = DataSet1.Tables(0).Rows(i)(10)
                Else
                    out_BTTopWidth = DataSet1.Tables(0).Rows(i)(8)
                    out_BTAngle = DataSet1.Tables(0).Rows(i)(11)
                End If

            Else
                out_BTTopWidth = DataSet1.Tables(0).Rows(i)(7)
                out_BTAngle = DataSet1.Tables(0).Rows(i)(10)
            End If

            out_BTotalHeight = DataSet1.Tables(0).Rows(i)(9)
            BeltMaterialDensity = DataSet1.Tables(0).Rows(i)(12)
        Next i

        Tempstr1 = "select * from SyncBelt_PulleyDimensions where B_Des= @BDes"
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        SqlCommand.Parameters.Clear()
        SqlCommand.Parameters.AddWithValue("@BDes", BeltType)
        DataAdapter2.SelectCommand = SqlCommand
        DataAdapter2.Fill(DataSet2)
        For i As Integer = 0 To DataSet2.Tables(0).Rows.Count - 1 Step 1
            out_PTInsideRootRadius = DataSet2.Tables(0).Rows(i)(1)
            out_PTOutsideRoothRadius = DataSet2.Tables(0).Rows(i)(2)
            out_PTGrooveBottomWidth = DataSet2.Tables(0).Rows(i)(3)
            out_PTGrooveDepth = DataSet2.Tables(0).Rows(i)(4)
            out_PTGrooveAngle = DataSet2.Tables(0).Rows(i)(5)
            BeltThkabovePCD = DataSet2.Tables(0).Rows(i)(6)
            out_PNomWidth = DataSet2.Tables(0).Rows(i)(7)
            out_PFlangedWidth = DataSet2.Tables(0).Rows(i)(8)
            out_PUnFlangedWidth = DataSet2.Tables(0).Rows(i)(9)
        Next i

        ' With DMethodFlag 0, the P2 and P3 tooth counts arrive in the two ratio slots, and both
        ' ratios are then derived from the diameters.
        If cDCriteriaFlag = 0 And cDMethodFlag = 0 Then
            out_NoOfTeeth_P1 = cNoOfTeeth_P1
            out_NoOfTeeth_P2 = cTrRatio12
            out_NoOfTeeth_P3 = cTrRatio13

            out_PitchDiameter_P1 = (out_NoOfTeeth_P1 * out_BeltPitch) / PI
            out_PitchDiameter_P2 = (out_NoOfTeeth_P2 * out_BeltPitch) / PI
            out_PitchDiameter_P3 = (out_NoOfTeeth_P3 * out_BeltPitch) / PI

            out_CenterDistance_12 = cCenterDistance12
            out_CenterDistance_13 = cCenterDistance13
            out_CenterDistance_23 = cCenterDistance23

            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1
            out_TrRatio_13 = out_PitchDiameter_P3 / out_PitchDiameter_P1

            ' The outside diameters are set before the Criteria routines run, because their
            ' fouling checks compare the foul length with half of out_OutsideDiameter_P1.
            out_OutsideDiameter_P1 = regionalObj.FormatNumber((out_PitchDiameter_P1 - BeltThkabovePCD), "0.00")
            out_OutsideDiameter_P2 = regionalObj.FormatNumber((out_PitchDiameter_P2 - BeltThkabovePCD), "0.00")
            out_OutsideDiameter_P3 = regionalObj.FormatNumber((out_PitchDiameter_P3 - BeltThkabovePCD), "0.00")

            ' Criteria_1 takes all three distances as given and corrects CD13 when cCDFlag13 is 1,
            ' or otherwise CD23 when cCDFlag23 is 1.
            Call Criteria_1(StdChoosen, cSectionID, BeltThkabovePCD, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_CenterDistance_12, out_CenterDistance_13, out_CenterDistance_23, cCDFlag13, cCDFlag23)

        ElseIf cDCriteriaFlag = 1 And cDMethodFlag = 0 Then

            out_NoOfTeeth_P1 = cNoOfTeeth_P1
            out_NoOfTeeth_P2 = cTrRatio12
            out_NoOfTeeth_P3 = cTrRatio13

            out_PitchDiameter_P1 = (out_NoOfTeeth_P1 * out_BeltPitch) / PI
            out_PitchDiameter_P2 = (out_NoOfTeeth_P2 * out_BeltPitch) / PI
            out_PitchDiameter_P3 = (out_NoOfTeeth_P3 * out_BeltPitch) / PI

            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1
            out_TrRatio_13 = out_PitchDiameter_P3 / out_PitchDiameter_P1

            ' CD23 is not set in this branch because Criteria_2 starts it at its minimum and
            ' searches upward from there.
            out_CenterDistance_12 = cCenterDistance12
            out_CenterDistance_13 = cCenterDistance13

            out_TrRatio_12 = out_PitchDiameter_P2 / out_PitchDiameter_P1
            out_TrRatio_13 = out_PitchDiameter_P3 / out_PitchDiameter_P1

            out_OutsideDiameter_P1 = regionalObj.FormatNumber((out_PitchDiameter_P1 - BeltThkabovePCD), "0.00")
            out_OutsideDiameter_P2 = regionalObj.FormatNumber((out_PitchDiameter_P2 - BeltThkabovePCD), "0.00")
            out_OutsideDiameter_P3 = regionalObj.FormatNumber((out_PitchDiameter_P3 - BeltThkabovePCD), "0.00")

            ' cCenterDistance23 is passed in the designation position of Criteria_2, and that
            ' routine forces the CD23 flag on whatever the caller sent.
            Call Criteria_2(StdChoosen, cSectionID, BeltThkabovePCD, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_CenterDistance_12, out_CenterDistance_13, cCenterDistance23, cCDFlag13, cCDFlag23)

        ElseIf cDCriteriaFlag = 0 And cDMethodFlag = 1 Then
            ' With ratios given, the tooth counts derive from z1: 20 teeth with ratios 2 and 3
            ' give 40 and 60. The ratios stay as given rather than being recomputed from the
            ' diameters.
            out_TrRatio_12 = cTrRatio12
            out_TrRatio_13 = cTrRatio13

            out_NoOfTeeth_P1 = cNoOfTeeth_P1
            out_NoOfTeeth_P2 = cNoOfTeeth_P1 * out_TrRatio_12
            out_NoOfTeeth_P3 = cNoOfTeeth_P1 * out_TrRatio_13

            out_PitchDiameter_P1 = (out_NoOfTeeth_P1 * out_BeltPitch) / PI
            out_PitchDiameter_P2 = (out_NoOfTeeth_P2 * out_BeltPitch) / PI
            out_PitchDiameter_P3 = (out_NoOfTeeth_P3 * out_BeltPitch) / PI

            out_CenterDistance_12 = cCenterDistance12
            out_CenterDistance_13 = cCenterDistance13
            out_CenterDistance_23 = cCenterDistance23

            out_OutsideDiameter_P1 = regionalObj.FormatNumber((out_PitchDiameter_P1 - BeltThkabovePCD), "0.00")
            out_OutsideDiameter_P2 = regionalObj.FormatNumber((out_PitchDiameter_P2 - BeltThkabovePCD), "0.00")
            out_OutsideDiameter_P3 = regionalObj.FormatNumber((out_PitchDiameter_P3 - BeltThkabovePCD), "0.00")

            Call Criteria_1(StdChoosen, cSectionID, BeltThkabovePCD, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_CenterDistance_12, out_CenterDistance_13, out_CenterDistance_23, cCDFlag13, cCDFlag23)

        ElseIf cDCriteriaFlag = 1 And cDMethodFlag = 1 Then
            out_TrRatio_12 = cTrRatio12
            out_TrRatio_13 = cTrRatio13

            out_NoOfTeeth_P1 = cNoOfTeeth_P1
            out_NoOfTeeth_P2 = cNoOfTeeth_P1 * out_TrRatio_12
            out_NoOfTeeth_P3 = cNoOfTeeth_P1 * out_TrRatio_13

            out_PitchDiameter_P1 = (out_NoOfTeeth_P1 * out_BeltPitch) / PI
            out_PitchDiameter_P2 = (out_NoOfTeeth_P2 * out_BeltPitch) / PI
            out_PitchDiameter_P3 = (out_NoOfTeeth_P3 * out_BeltPitch) / PI

            out_CenterDistance_12 = cCenterDistance12
            out_CenterDistance_13 = cCenterDistance13

            out_OutsideDiameter_P1 = regionalObj.FormatNumber((out_PitchDiameter_P1 - BeltThkabovePCD), "0.00")
            out_OutsideDiameter_P2 = regionalObj.FormatNumber((out_PitchDiameter_P2 - BeltThkabovePCD), "0.00")
            out_OutsideDiameter_P3 = regionalObj.FormatNumber((out_PitchDiameter_P3 - BeltThkabovePCD), "0.00")

            Call Criteria_2(StdChoosen, cSectionID, BeltThkabovePCD, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_CenterDistance_12, out_CenterDistance_13, cCenterDistance23, cCDFlag13, cCDFlag23)

        End If

        ' The P2 and P3 speeds are the P1 speed divided by each ratio, and each torque uses the
        ' same power at its own speed.
        out_Speed_P1 = cSpeed
        out_Speed_P2 = Val(out_Speed_P1 / out_TrRatio_12)
        out_Speed_P3 = Val(out_Speed_P1 / out_TrRatio_13)

        out_Torque_P1 = (cPower * 60000) / (2 * PI * out_Speed_P1)
        out_Torque_P2 = (cPower * 60000) / (2 * PI * out_Speed_P2)
        out_Torque_P3 = (cPower * 60000) / (2 * PI * out_Speed_P3)

        ' The force formulas below use this pitch-diameter velocity.
        out_circumferetialVelocity = PI * out_PitchDiameter_P1 * out_Speed_P1 / 60000

        'Calculating Density of Belt
        Y = out_BeltPitch * out_BTHeight
        Btanbeta = out_BTHeight * Math.Tan((out_BTAngle / 2) * (PI / 180))
        e = 0.5 * out_BTHeight * (out_BeltPitch - out_BTTopWidth - 2 * Btanbeta)
        Bltc = Val(((Y - e) * (10 ^ -6)))

        ' Without a belt count the routine stops here. Unlike the two-pulley routine, it does not
        ' clear the force, rating and load fields first, so they keep their earlier values.
        If out_NoOfBeltTeeth = 0 Then
            Exit Function
        End If
        L0 = out_NoOfBeltTeeth * out_BeltPitch * (10 ^ -3)

        MaxBelttensileForce = Val(BeltMaterialDensity * Bltc * out_PNomWidth * out_NoOfBeltTeeth * (10 ^ -3))
        MaxBelttensileForce = Val(MaxBelttensileForce / L0)

        Dim val_circumferetialVelocity As Double
        val_circumferetialVelocity = Val(Val(6.283 * out_Speed_P1 / 60) * out_BeltPitch * (out_NoOfTeeth_P1) / 6283)
        If Double.IsInfinity(out_circumferetialVelocity) = False Then


            out_TangentialForce = Val((1000 * out_InputPower) / (out_circumferetialVelocity))
            out_CentrifugalForce = Val(MaxBelttensileForce * (out_circumferetialVelocity) ^ 2)

            If Double.IsInfinity(out_CentrifugalForce) = False Then
                out_TotalTensileForce = Val(out_TangentialForce + out_CentrifugalForce)
            Else
                out_CentrifugalForce = 0
                out_TotalTensileForce = Val(out_TangentialForce + out_CentrifugalForce)
                FailureNumber = 13
                FailureString = FailureString & FailureNumber & "##"
            End If
        Else
            out_circumferetialVelocity = 0
            out_CentrifugalForce = 0
            out_TotalTensileForce = Val(out_TangentialForce + out_CentrifugalForce)
            FailureNumber = 13
            FailureString = FailureString & FailureNumber & "##"
        End If

        If StdChoosen = 1 Or StdChoosen = 2 Or StdChoosen = 3 Then

            Dim Wb As Double
            If out_BeltPitch = 2.032 Then
                Wb = 6.4
            ElseIf out_BeltPitch = 3.175 Then
                Wb = 6.4
            ElseIf out_BeltPitch = 5.08 Then
                Wb = 9.5
            ElseIf out_BeltPitch = 9.525 Then
                Wb = 25.4
            ElseIf out_BeltPitch = 12.7 Then
                Wb = 76.2
            ElseIf out_BeltPitch = 22.225 Then
                Wb = 101.6
            ElseIf out_BeltPitch = 31.75 Then
                Wb = 127
            End If
            out_WidthFactor = ((out_PNomWidth / Wb) ^ 1.14 * 1)
            ' In the three-pulley case, the teeth-in-mesh formula looks only at pulleys 1 and 2
            ' and at out_CenterDistance_12, and the ratio factor below uses out_TrRatio_12 alone.
            out_TeethInMesh = out_NoOfTeeth_P1 / 2 - (out_BeltPitch * out_NoOfTeeth_P1 * (out_NoOfTeeth_P2 - out_NoOfTeeth_P1) / (19.7380445 * out_CenterDistance_12))

            If Val(out_TeethInMesh) >= 6 Then
                out_TeethInMeshFactor = 1

            Else
                out_TeethInMeshFactor = 1 - 0.2 * (6 - out_TeethInMesh)

            End If

            If out_TrRatio_12 <= 1.24 Then
                out_RatioFactor = 0
            ElseIf out_TrRatio_12 >= 1.25 And out_TrRatio_12 <= 1.74 Then
                out_RatioFactor = 0.1
            ElseIf out_TrRatio_12 >= 1.75 And out_TrRatio_12 <= 2.49 Then
                out_RatioFactor = 0.2
            ElseIf out_TrRatio_12 >= 2.5 And out_TrRatio_12 <= 3.49 Then
                out_RatioFactor = 0.3
            ElseIf out_TrRatio_12 >= 3.5 Then
                out_RatioFactor = 0.4
            End If


            If out_CentrifugalForce <> 0 Then

                out_AllowableLoad = Val(out_TableLoad * out_WidthFactor)
                out_CalculatedLoad = Val(out_TangentialForce * (cServiceFactor + out_RatioFactor))

                If out_CalculatedLoad >= out_AllowableLoad Then
                    FailureNumber = 4
                    FailureString = FailureString & FailureNumber & "##"
                    Exit Function
                End If
            Else
                out_AllowableLoad = 0
                out_CalculatedLoad = 0
            End If


        ElseIf StdChoosen = 4 Then

            If Double.IsInfinity(out_CentrifugalForce) = False Then
                TransmissionCapacity = 0.5236 * out_PitchDiameter_P1 * out_Speed_P1 * (out_TableLoad - out_CentrifugalForce) * (10 ^ -7)
                out_TotalTensileForce = Val(out_TangentialForce + out_CentrifugalForce)
            Else
                out_CentrifugalForce = 0
                TransmissionCapacity = 0
                FailureNumber = 13
                FailureString = FailureString & FailureNumber & "##"
            End If

            If out_PNomWidth = 6.4 Then
                out_WidthFactor = 0.15
            ElseIf out_PNomWidth = 7.9 Then
                out_WidthFactor = 0.21
            ElseIf out_PNomWidth = 9.5 Then
                out_WidthFactor = 0.28
            ElseIf out_PNomWidth = 12.7 Then
                out_WidthFactor = 0.42
            ElseIf out_PNomWidth = 19.1 Then
                out_WidthFactor = 0.71
            ElseIf out_PNomWidth = 25.4 Then
                out_WidthFactor = 1
            ElseIf out_PNomWidth = 38.1 Then
                out_WidthFactor = 1.56
            ElseIf out_PNomWidth = 50.8 Then
                out_WidthFactor = 2.14
            ElseIf out_PNomWidth = 76.2 Then
                out_WidthFactor = 3.36
            ElseIf out_PNomWidth = 101.6 Then
                out_WidthFactor = 4.76
            ElseIf out_PNomWidth = 127 Then
                out_WidthFactor = 6.15
            End If

            ' The P1 arc here is the one that getCBL_3 or getCD_3 left in the field. It is not
            ' rounded to whole degrees the way the two-pulley arc is.
            out_TeethInMesh = out_NoOfTeeth_P1 * (out_ArcOfContact_P1 / 360)

            If Val(out_TeethInMesh) >= 6 Then
                out_TeethInMeshFactor = 1

            Else
                out_TeethInMeshFactor = 1 - 0.2 * (6 - out_TeethInMesh)

            End If


            out_PowerRating = TransmissionCapacity * out_WidthFactor * out_TeethInMeshFactor

            ' This records the same code 13 as the two-pulley check; nothing follows it, so the
            ' routine ends either way.
            If out_DesignPower >= out_PowerRating Then
                FailureNumber = 13
                FailureString = FailureString & FailureNumber & "##"

            End If

        End If
    End Function

    ''' <summary>
    ''' Picks the standard belt tooth count nearest to gCalBeltTeeth from column gBelIndex of
    ''' SynBelt_teeth, walking down the rows and treating the column as ascending. Returns 0 when no
    ''' count can be chosen.
    ''' </summary>
    Private Function getBteeth(ByVal gBelIndex As Integer, ByVal gCalBeltTeeth As Double) As Double
        Dim DataAdapter1 As New SQLiteDataAdapter
        Dim l As Integer
        Dim Tempvar1 As Double
        Dim Tempvar2 As Double
        Dim Tempvar3 As Double
        Dim Ret As Double
        Dim DataSet1 As New DataSet()
        Dim SqlCommand As New SQLiteCommand
        Dim SqlCommand2 As New SQLiteCommand

        ' The whole table is read on every call; only the column for gBelIndex is used.
        Tempstr1 = "select * from SynBelt_teeth"
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)


        ' A first value already equal to MaxBeltTeeth skips everything and returns 0.
        Tempvar2 = DataSet1.Tables(0).Rows(0)(gBelIndex)

        If Tempvar2 <> MaxBeltTeeth Then

            Tempvar2 = DataSet1.Tables(0).Rows(0)(gBelIndex)
            ' A count below the first listed value takes that smallest standard count.
            If gCalBeltTeeth < Tempvar2 Then
                Ret = Val(Tempvar2)
            Else
                ' Reading the second row here requires the table to hold at least two rows; with
                ' fewer, the read throws and Calculate reports failure 8.
                Tempvar3 = DataSet1.Tables(0).Rows(1)(gBelIndex)

                For l = 1 To DataSet1.Tables(0).Rows.Count - 1 Step 1


                    ' The walk stops once the lower value of the pair reaches MaxBeltTeeth,
                    ' returning whatever was chosen so far, which is 0 if nothing was.
                    If Tempvar2 = MaxBeltTeeth Then
                        Exit For
                    End If

                    Tempvar3 = DataSet1.Tables(0).Rows(l)(gBelIndex)

                    ' A zero cell ends the column for this section. A count beyond the last
                    ' non-zero value, or beyond the last row, matches no pair and returns 0.
                    If Tempvar3 = 0 Then
                        Exit For
                    End If
                    ' Calculate the Average Value
                    If gCalBeltTeeth = Tempvar2 Then
                        Ret = Tempvar2
                        Exit For
                    ElseIf gCalBeltTeeth = Tempvar3 Then
                        Ret = Tempvar3
                        Exit For
                    Else
                        ' Each adjacent pair is split at its midpoint. With values 60, 70 and 80,
                        ' a count of 73.2 misses the pair 60/70, then falls below 75 in the pair
                        ' 70/80 and becomes 70. A count exactly at a midpoint passes neither test,
                        ' and it fails every later pair as well.
                        If gCalBeltTeeth < ((Tempvar2 + Tempvar3) / 2) And gCalBeltTeeth >= Tempvar2 Then
                            Ret = Tempvar2
                            Exit For
                        ElseIf gCalBeltTeeth > ((Tempvar2 + Tempvar3) / 2) And gCalBeltTeeth <= Tempvar3 Then
                            Ret = Tempvar3
                            Exit For
                        End If
                    End If
                    ' The upper value becomes the lower value of the next pair.
                    Tempvar2 = Tempvar3

                Next l
            End If
        End If
        getBteeth = Ret
    End Function

    ''' <summary>
    ''' Treats the three centre distances as the sides of a triangle and returns −1 when the angles
    ''' at pulleys 1 and 2 are both acute, 0 when the sides cannot form a triangle, and otherwise
    ''' the fouling distance. Callers skip their checks on −1, record code 11 on 0, and record code
    ''' 9 when the distance is below half of out_OutsideDiameter_P1.
    ''' </summary>
    Public Function getFoulLength(ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double) As Double
        Dim Alpha1 As Double
        Dim Alpha2 As Double
        Dim Alpha3 As Double
        Dim b As Double
        Dim FailureFlag As Integer = 0
        ' By the law of cosines, this is the cosine of the angle at pulley 1, between sides 12 and
        ' 13. A value above 1 happens when |CD_12 − CD_13| > CD_23: sides 200, 50 and 100 give
        ' 1.625.
        b = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))
        If b > 1 Then
            FailureFlag = 1
        End If
        ' The same arccos identity as in the two-pulley arc turns each cosine into an angle in
        ' degrees.
        Alpha1 = (Math.Atan(-b / Math.Sqrt(-b * b + 1)) + 2 * Math.Atan(1)) * 57.29577951308232

        ' The cosine of the angle at pulley 2 lies between sides 12 and 23, and the next one, at
        ' pulley 3, lies between sides 23 and 13.
        b = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))
        If b > 1 Then
            FailureFlag = 1
        End If
        Alpha2 = (Math.Atan(-b / Math.Sqrt(-b * b + 1)) + 2 * Math.Atan(1)) * 57.29577951308232

        b = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))
        If b > 1 Then
            FailureFlag = 1
        End If
        Alpha3 = (Math.Atan(-b / Math.Sqrt(-b * b + 1)) + 2 * Math.Atan(1)) * 57.29577951308232

        If FailureFlag <> 1 Then
            ' Both angles at pulleys 1 and 2 being acute returns −1, which callers treat as
            ' needing no fouling check.
            If Alpha1 < 90 And Alpha2 < 90 Then
                FailureFlag = -1
            End If
        End If
        If FailureFlag = 0 Then
            ' With an obtuse or right angle at pulley 1, CD_12 × sin(angle at pulley 2) is the
            ' distance from pulley 1's centre to the line through centres 2 and 3. Sides 100, 100
            ' and 180 give angles of 128.3° and 25.84°, so the distance is 100 × 0.4359 = 43.59.
            If Alpha1 >= 90 Then
                FoulLength = CD_12 * Math.Sin(Alpha2 * (Math.PI / 180))
            End If

            ' With the angle at pulley 2 obtuse, the distance is instead measured from pulley 2's
            ' centre to the line through centres 1 and 3.
            If Alpha2 >= 90 Then
                FoulLength = CD_12 * Math.Sin(Alpha1 * (Math.PI / 180))
            End If
        End If

        If FailureFlag <> -1 Then
            If FailureFlag = 0 Then
                getFoulLength = FoulLength
            ElseIf FailureFlag = 1 Then
                getFoulLength = 0
            End If
        Else
            getFoulLength = -1
        End If

    End Function

    ''' <summary>
    ''' Returns the belt pitch length around three pulleys as the sum of three arc lengths and three
    ''' straight spans. As a side effect it sets out_ArcOfContact_P1 to P3, which the rating code
    ''' later reads.
    ''' </summary>
    Public Function getCBL_3(ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double, ByVal PitchDia_P1 As Double, ByVal PitchDia_P2 As Double, ByVal PitchDia_P3 As Double) As Double
        Dim BETA12 As Double
        Dim BETA13 As Double
        Dim BETA23 As Double
        Dim Gamma12 As Double
        Dim Gamma13 As Double
        Dim Gamma23 As Double
        Dim m As Double
        Dim Ans As Double
        Dim Length11 As Double
        Dim Length22 As Double
        Dim Length33 As Double
        Dim sumOfArcoficontact12 As Double
        Dim sumOfArcoficontact23 As Double
        Dim sumOfArcoficontact13 As Double
        ' BETA12 is the triangle angle at pulley 1 (opposite CD_23), BETA13 the angle at pulley 2
        ' (opposite CD_13), and BETA23 the angle at pulley 3. A cosine of 1 or more sets the angle
        ' to 0.
        Dim w As Double = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))
        If w < 1 Then
            BETA12 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
        Else
            BETA12 = 0
        End If

        w = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))
        If w < 1 Then
            BETA13 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
        Else
            BETA13 = 0
        End If

        w = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))
        If w < 1 Then
            BETA23 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
        End If
        ' Each Gamma is arcsin(|Δd| / 2C), the tilt of a straight span caused by unequal
        ' diameters. The nested tests on diameter order choose whether each tilt adds to or
        ' subtracts from each arc.
        If PitchDia_P2 >= PitchDia_P3 Then
            m = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
            ' atan(m / √(1 − m²)) is arcsin m, converted to degrees.
            Gamma23 = Math.Atan(m / Math.Sqrt(-m * m + 1)) * 57.29577951308232

            If PitchDia_P1 >= PitchDia_P2 Then
                Ans = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                Gamma12 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                If PitchDia_P3 >= PitchDia_P1 Then
                    Ans = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Gamma13 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                    ' With equal diameters all tilts are 0, so the arcs are 180 − BETA12, 180 −
                    ' BETA13 and BETA12 + BETA13, which add up to 360. On an equilateral triangle
                    ' each arc is 120°.
                    out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                    out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 - Gamma23)

                ElseIf PitchDia_P3 < PitchDia_P1 Then

                    Ans = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Gamma13 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 + Gamma13)
                    out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 + Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 - Gamma23)

                End If
            ElseIf PitchDia_P2 > PitchDia_P1 Then
                Ans = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                Gamma12 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                If PitchDia_P3 >= PitchDia_P1 Then
                    Ans = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Gamma13 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                    out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 - Gamma23)


                ElseIf PitchDia_P3 < PitchDia_P1 Then

                    Ans = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Gamma13 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 + Gamma13)
                    out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 - Gamma23)

                End If
            End If

        ElseIf PitchDia_P2 < PitchDia_P3 Then
            m = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
            Gamma23 = Math.Atan(m / Math.Sqrt(-m * m + 1)) * 57.29577951308232

            If PitchDia_P1 >= PitchDia_P2 Then
                Ans = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                Gamma12 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                If PitchDia_P3 >= PitchDia_P1 Then

                    Ans = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Gamma13 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 - Gamma13)
                    out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 - Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 + Gamma23)

                ElseIf PitchDia_P3 < PitchDia_P1 Then

                    Ans = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Gamma13 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 + Gamma13)
                    out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 - Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 + Gamma23)

                End If
            ElseIf PitchDia_P2 > PitchDia_P1 Then
                Ans = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                Gamma12 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                If PitchDia_P3 >= PitchDia_P1 Then

                    Ans = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Gamma13 = Math.Atan(Ans / Math.Sqrt(-Ans * Ans + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                    out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 - Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 + Gamma23)

                End If
            End If
        End If
        ' Arc length is the radius times the arc in radians; three 50-diameter pulleys at 120°
        ' each give 3 × 52.36 = 157.08.
        Length11 = Val(PitchDia_P1 / 2 * ((out_ArcOfContact_P1) * (PI / 180)))
        Length22 = Val(PitchDia_P2 / 2 * ((out_ArcOfContact_P2) * (PI / 180)))
        Length33 = Val(PitchDia_P3 / 2 * ((out_ArcOfContact_P3) * (PI / 180)))

        ' Each straight span is its centre distance times the cosine of its tilt, so the spans
        ' equal the full distances when the diameters match.
        sumOfArcoficontact12 = Val(CD_12 * Math.Cos(Gamma12 * (PI / 180)))
        sumOfArcoficontact23 = Val(CD_23 * Math.Cos(Gamma23 * (PI / 180)))
        sumOfArcoficontact13 = Val(CD_13 * Math.Cos(Gamma13 * (PI / 180)))

        ' For three 50-diameter pulleys on a triangle with sides of 100, the length is 157.08 +
        ' 300 = 457.08.
        getCBL_3 = Val(Length11 + Length22 + Length33 + sumOfArcoficontact12 + sumOfArcoficontact23 + sumOfArcoficontact13)

    End Function

    ''' <summary>
    ''' Moves one centre distance, CD_13 when CD13Flag is 1 or else CD_23 when CD23Flag is 1, in
    ''' steps of 0.1 until the computed belt length passes BeltPitchLen, checking for fouling as it
    ''' goes. If fouling or an over-long start stops it, it steps back toward the next shorter
    ''' standard length. It returns the moved distance and expects one of the two flags to be 1.
    ''' </summary>
    Public Function getCD_3(ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double, ByVal PitchDia_P1 As Double, ByVal PitchDia_P2 As Double, ByVal PitchDia_P3 As Double, ByVal BeltPitchLen As Double, ByVal CD13Flag As Int32, ByVal CD23Flag As Int32, ByVal dStdchoosen As Int16, ByVal dSectionID As Int16, ByVal dMinCD_12 As Double, ByVal dMinCD_13 As Double, ByVal CalBeltTeeth As Double, ByVal CriteriaFlag As Int32) As Double

        Dim Gamma13 As Double
        Dim Gamma23 As Double
        Dim Gamma12 As Double
        Dim BETA12 As Double
        Dim BETA13 As Double
        Dim BETA23 As Double
        Dim Gamma11 As Double
        Dim Gamma22 As Double
        Dim Gamma33 As Double
        Dim BeltPitchLenCal As Double
        Dim STOPFLAG As Int32 = 0

        ' Before any stepping, the length is first computed at the distances passed in, using the
        ' same angle, tilt and arc rules as getCBL_3.
        Dim w As Double = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))

        If w < 1 Then
            BETA12 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
        Else
            BETA12 = 0
        End If

        w = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))

        If w < 1 Then
            BETA13 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
        Else
            BETA13 = 0
        End If

        w = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))

        If w < 1 Then
            BETA23 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
        End If

        If PitchDia_P2 >= PitchDia_P3 Then
            Dim D As Double = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
            Gamma23 = Math.Atan(D / Math.Sqrt(-D * D + 1)) * 57.29577951308232

            If PitchDia_P1 >= PitchDia_P2 Then
                Dim H As Double = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                If PitchDia_P3 >= PitchDia_P1 Then
                    Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                    out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 - Gamma23)

                ElseIf PitchDia_P3 < PitchDia_P1 Then

                    Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 + Gamma13)
                    out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 + Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 - Gamma23)


                End If
            ElseIf PitchDia_P2 > PitchDia_P1 Then
                Dim H As Double = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                If PitchDia_P3 >= PitchDia_P1 Then
                    Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                    out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 - Gamma23)


                ElseIf PitchDia_P3 < PitchDia_P1 Then

                    Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 + Gamma13)
                    out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 - Gamma23)


                End If
            End If

        ElseIf PitchDia_P2 < PitchDia_P3 Then

            Dim D As Double = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
            Gamma23 = Math.Atan(D / Math.Sqrt(-D * D + 1)) * 57.29577951308232

            If PitchDia_P1 >= PitchDia_P2 Then
                Dim H As Double = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                If PitchDia_P3 >= PitchDia_P1 Then

                    Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 - Gamma13)
                    out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 - Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 + Gamma23)

                ElseIf PitchDia_P3 < PitchDia_P1 Then

                    Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 + Gamma13)
                    out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 - Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 + Gamma23)


                End If
            ElseIf PitchDia_P2 > PitchDia_P1 Then
                Dim H As Double = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                If PitchDia_P3 >= PitchDia_P1 Then

                    Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                    out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                    out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 - Gamma23)
                    out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 + Gamma23)

                End If
            End If
        End If

        Gamma11 = Val(PitchDia_P1 / 2 * ((out_ArcOfContact_P1) * (PI / 180)))
        Gamma22 = Val(PitchDia_P2 / 2 * ((out_ArcOfContact_P2) * (PI / 180)))
        Gamma33 = Val(PitchDia_P3 / 2 * ((out_ArcOfContact_P3) * (PI / 180)))

        Dim d11 As Double = Val(CD_12 * Math.Cos(Gamma12 * (PI / 180)))
        Dim d22 As Double = Val(CD_23 * Math.Cos(Gamma23 * (PI / 180)))
        Dim d33 As Double = Val(CD_13 * Math.Cos(Gamma13 * (PI / 180)))

        BeltPitchLenCal = Val(Gamma11 + Gamma22 + Gamma33 + d11 + d22 + d33)

        ' When the belt is already too short at the start, CriteriaFlag 1 replaces the target with
        ' the standard length for BeltPitchLen / pitch, and CriteriaFlag 2 goes straight to the
        ' step-back through STOPFLAG.
        If CriteriaFlag = 1 Then
            If BeltPitchLenCal > BeltPitchLen Then
                out_CalBeltTeeth = BeltPitchLen / out_BeltPitch
                out_NoOfBeltTeeth = getBteeth(BeltIndex, out_CalBeltTeeth)
                out_stdBeltPitchLength = out_NoOfBeltTeeth * out_BeltPitch
                BeltPitchLen = out_stdBeltPitchLength
            End If
        ElseIf CriteriaFlag = 2 Then
            If BeltPitchLenCal > BeltPitchLen Then
                STOPFLAG = 1
            End If
        End If

        ' The growth loop runs while the target is at least the computed length; a starting length
        ' above the target skips it.
        Do While BeltPitchLen >= BeltPitchLenCal

            w = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))

            If w < 1 Then
                BETA12 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
            Else
                BETA12 = 0
            End If

            w = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))

            If w < 1 Then
                BETA13 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
            Else
                BETA13 = 0
            End If

            w = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))

            If w < 1 Then
                BETA23 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
            End If

            ' Fouling is checked at the current distances before each step. A foul length of 0, or
            ' one below half of out_OutsideDiameter_P1, stops the growth and sends control to the
            ' step-back; a result of −1 lets it continue.
            FoulLength = getFoulLength(CD_12, CD_23, CD_13)

            If FoulLength <> -1 Then
                If FoulLength = 0 Or FoulLength < (out_OutsideDiameter_P1 / 2) Then
                    STOPFLAG = 1
                    Exit Do
                End If
            End If


            If PitchDia_P2 >= PitchDia_P3 Then
                Dim D As Double = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
                Gamma23 = Math.Atan(D / Math.Sqrt(-D * D + 1)) * 57.29577951308232

                If PitchDia_P1 >= PitchDia_P2 Then
                    Dim H As Double = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                    Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                    If PitchDia_P3 >= PitchDia_P1 Then
                        Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                        Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                        out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                        out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                        out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 - Gamma23)

                    ElseIf PitchDia_P3 < PitchDia_P1 Then

                        Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                        Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                        out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 + Gamma13)
                        out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 + Gamma23)
                        out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 - Gamma23)


                    End If


                ElseIf PitchDia_P2 > PitchDia_P1 Then
                    Dim H As Double = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                    Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                    If PitchDia_P3 >= PitchDia_P1 Then
                        Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                        Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                        out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                        out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                        out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 - Gamma23)


                    ElseIf PitchDia_P3 < PitchDia_P1 Then

                        Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                        Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                        out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 + Gamma13)
                        out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                        out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 - Gamma23)


                    End If
                End If

            ElseIf PitchDia_P2 < PitchDia_P3 Then

                Dim D As Double = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
                Gamma23 = Math.Atan(D / Math.Sqrt(-D * D + 1)) * 57.29577951308232

                If PitchDia_P1 >= PitchDia_P2 Then
                    Dim H As Double = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                    Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                    If PitchDia_P3 >= PitchDia_P1 Then

                        Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                        Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                        out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 - Gamma13)
                        out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 - Gamma23)
                        out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 + Gamma23)

                    ElseIf PitchDia_P3 < PitchDia_P1 Then

                        Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                        Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                        out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 + Gamma13)
                        out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 - Gamma23)
                        out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 + Gamma23)


                    End If
                ElseIf PitchDia_P2 > PitchDia_P1 Then
                    Dim H As Double = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                    Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                    If PitchDia_P3 >= PitchDia_P1 Then

                        Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                        Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                        out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                        out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 - Gamma23)
                        out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 + Gamma23)

                    End If
                End If
            End If

            Gamma11 = Val(PitchDia_P1 / 2 * ((out_ArcOfContact_P1) * (PI / 180)))
            Gamma22 = Val(PitchDia_P2 / 2 * ((out_ArcOfContact_P2) * (PI / 180)))
            Gamma33 = Val(PitchDia_P3 / 2 * ((out_ArcOfContact_P3) * (PI / 180)))

            d11 = Val(CD_12 * Math.Cos(Gamma12 * (PI / 180)))
            d22 = Val(CD_23 * Math.Cos(Gamma23 * (PI / 180)))
            d33 = Val(CD_13 * Math.Cos(Gamma13 * (PI / 180)))

            ' The length is computed before the step, so the loop ends one 0.1 step past the first
            ' distance whose length exceeded the target. When both flags are 1, only CD_13 moves.
            BeltPitchLenCal = Val(Gamma11 + Gamma22 + Gamma33 + d11 + d22 + d33)

            If CD13Flag = 1 Then
                CD_13 = CD_13 + 0.1
            ElseIf CD23Flag = 1 Then
                CD_23 = CD_23 + 0.1
            End If
        Loop

        If STOPFLAG = 1 Then
            ' Step-back: take the standard count just below CalBeltTeeth and shrink the flagged
            ' distance by 0.1 while the recomputed length stays at or above that previous standard
            ' length, starting from out_NoOfBeltTeeth × pitch. out_stdBeltPitchLength is left
            ' holding the previous standard length.
            out_stdBeltPitchLength = getPreviousBTeeth(dStdchoosen, BeltIndex, CalBeltTeeth)
            out_stdBeltPitchLength = out_stdBeltPitchLength * out_BeltPitch
            BeltPitchLen = out_stdBeltPitchLength
            ' Starting from the current standard length makes the shrinking loop run at least once
            ' whenever that length is at or above the previous standard length.
            BeltPitchLenCal = out_NoOfBeltTeeth * out_BeltPitch
            ' Clearing the stop flag lets the moved distance be returned after the step-back.
            STOPFLAG = 0
            Do While BeltPitchLenCal >= BeltPitchLen
                w = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))

                If w < 1 Then
                    BETA12 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
                Else
                    BETA12 = 0
                End If

                w = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))

                If w < 1 Then
                    BETA13 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
                Else
                    BETA13 = 0
                End If

                w = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))

                If w < 1 Then
                    BETA23 = (Math.Atan(-w / Math.Sqrt(-w * w + 1)) + 2 * Math.Atan(1)) * 57.29577951308232
                End If

                If PitchDia_P2 >= PitchDia_P3 Then
                    Dim D As Double = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
                    Gamma23 = Math.Atan(D / Math.Sqrt(-D * D + 1)) * 57.29577951308232

                    If PitchDia_P1 >= PitchDia_P2 Then
                        Dim H As Double = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                        Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                        If PitchDia_P3 >= PitchDia_P1 Then
                            Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                            out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                            out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                            out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 - Gamma23)

                        ElseIf PitchDia_P3 < PitchDia_P1 Then

                            Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                            out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 + Gamma13)
                            out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 + Gamma23)
                            out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 - Gamma23)


                        End If
                    ElseIf PitchDia_P2 > PitchDia_P1 Then
                        Dim H As Double = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                        Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                        If PitchDia_P3 >= PitchDia_P1 Then
                            Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                            out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                            out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                            out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 - Gamma23)

                        ElseIf PitchDia_P3 < PitchDia_P1 Then

                            Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                            out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 + Gamma13)
                            out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 + Gamma23)
                            out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 - Gamma23)

                        End If
                    End If

                ElseIf PitchDia_P2 < PitchDia_P3 Then

                    Dim D As Double = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
                    Gamma23 = Math.Atan(D / Math.Sqrt(-D * D + 1)) * 57.29577951308232

                    If PitchDia_P1 >= PitchDia_P2 Then
                        Dim H As Double = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                        Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                        If PitchDia_P3 >= PitchDia_P1 Then

                            Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                            out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 - Gamma13)
                            out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 - Gamma23)
                            out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 + Gamma23)

                        ElseIf PitchDia_P3 < PitchDia_P1 Then

                            Dim K As Double = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                            Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                            out_ArcOfContact_P1 = Val(180 + Gamma12 - BETA12 + Gamma13)
                            out_ArcOfContact_P2 = Val(180 - Gamma12 - BETA13 - Gamma23)
                            out_ArcOfContact_P3 = Val(BETA12 + BETA13 - Gamma13 + Gamma23)

                        End If
                    ElseIf PitchDia_P2 > PitchDia_P1 Then
                        Dim H As Double = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                        Gamma12 = Math.Atan(H / Math.Sqrt(-H * H + 1)) * 57.29577951308232

                        If PitchDia_P3 >= PitchDia_P1 Then

                            Dim K As Double = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                            Gamma13 = Math.Atan(K / Math.Sqrt(-K * K + 1)) * 57.29577951308232

                            out_ArcOfContact_P1 = Val(180 - Gamma12 - BETA12 - Gamma13)
                            out_ArcOfContact_P2 = Val(180 + Gamma12 - BETA13 - Gamma23)
                            out_ArcOfContact_P3 = Val(BETA12 + BETA13 + Gamma13 + Gamma23)

                        End If
                    End If
                End If

                Gamma11 = Val(PitchDia_P1 / 2 * ((out_ArcOfContact_P1) * (PI / 180)))
                Gamma22 = Val(PitchDia_P2 / 2 * ((out_ArcOfContact_P2) * (PI / 180)))
                Gamma33 = Val(PitchDia_P3 / 2 * ((out_ArcOfContact_P3) * (PI / 180)))

                d11 = Val(CD_12 * Math.Cos(Gamma12 * (PI / 180)))
                d22 = Val(CD_23 * Math.Cos(Gamma23 * (PI / 180)))
                d33 = Val(CD_13 * Math.Cos(Gamma13 * (PI / 180)))

                BeltPitchLenCal = Val(Gamma11 + Gamma22 + Gamma33 + d11 + d22 + d33)

                If CD13Flag = 1 Then
                    ' The step-back has no fouling check. It ends one 0.1 step past the first
                    ' distance whose length fell below the previous standard length.
                    CD_13 = CD_13 - 0.1
                ElseIf CD23Flag = 1 Then
                    CD_23 = CD_23 - 0.1
                End If

            Loop
        End If

        ' When neither flag is 1, nothing is assigned and the function returns 0.
        If STOPFLAG = 0 Then
            If CD13Flag = 1 Then
                getCD_3 = CD_13
            ElseIf CD23Flag = 1 Then
                getCD_3 = CD_23
            End If

        End If
    End Function

    ''' <summary>
    ''' Copies each result field into the output structure, turning any infinite or NaN value into
    ''' 0. It then compares the mounting hub diameters against each pulley's room for a hub, appends
    ''' codes 14, 15 and 16, sets the geometry-fail flag, and finally copies FailureString.
    ''' </summary>
    Public Function GetOutputsAll(ByVal gMountingHD_1 As Double, ByVal gMountingHD_2 As Double, ByVal gMountingHD_3 As Double, ByVal gNoOfPulleys As Int16) As clsSyncBeltsC.Struct_SyncBeltsOutputs
        Dim ObjStruct As clsSyncBeltsC.Struct_SyncBeltsOutputs
        Dim objHub As Double()
        ' ReDim with upper bound 2 gives three slots, one per pulley.
        ReDim objHub(2)
        ' Every field follows the same pattern: a finite value is copied and a non-finite one
        ' becomes 0. The hub check below therefore works on cleaned values.
        If Double.IsInfinity(out_NoOfTeeth_P1) = True Or Double.IsNaN(out_NoOfTeeth_P1) = True Then
            ObjStruct.Struct_NoOfTeeth_P1 = 0
        Else
            ObjStruct.Struct_NoOfTeeth_P1 = out_NoOfTeeth_P1
        End If
        If Double.IsInfinity(out_NoOfTeeth_P2) = True Or Double.IsNaN(out_NoOfTeeth_P2) = True Then
            ObjStruct.Struct_NoOfTeeth_P2 = 0
        Else
            ObjStruct.Struct_NoOfTeeth_P2 = out_NoOfTeeth_P2
        End If
        If Double.IsInfinity(out_NoOfTeeth_P3) = True Or Double.IsNaN(out_NoOfTeeth_P3) = True Then
            ObjStruct.Struct_NoOfTeeth_P3 = 0
        Else
            ObjStruct.Struct_NoOfTeeth_P3 = out_NoOfTeeth_P3
        End If

        If Double.IsInfinity(out_Speed_P1) = True Or Double.IsNaN(out_Speed_P1) = True Then
            ObjStruct.Struct_Speed_P1 = 0
        Else
            ObjStruct.Struct_Speed_P1 = out_Speed_P1
        End If

        If Double.IsInfinity(out_Speed_P2) = True Or Double.IsNaN(out_Speed_P2) = True Then
            ObjStruct.Struct_Speed_P2 = 0
        Else
            ObjStruct.Struct_Speed_P2 = out_Speed_P2
        End If

        If Double.IsInfinity(out_Speed_P3) = True Or Double.IsNaN(out_Speed_P3) = True Then
            ObjStruct.Struct_Speed_P3 = 0
        Else
            ObjStruct.Struct_Speed_P3 = out_Speed_P3
        End If

        If Double.IsInfinity(out_Torque_P1) = True Or Double.IsNaN(out_Torque_P1) = True Then
            ObjStruct.Struct_Torque_P1 = 0
        Else
            ObjStruct.Struct_Torque_P1 = out_Torque_P1
        End If

        If Double.IsInfinity(out_Torque_P2) = True Or Double.IsNaN(out_Torque_P2) = True Then
            ObjStruct.Struct_Torque_P2 = 0
        Else
            ObjStruct.Struct_Torque_P2 = out_Torque_P2
        End If

        If Double.IsInfinity(out_Torque_P3) = True Or Double.IsNaN(out_Torque_P3) = True Then
            ObjStruct.Struct_Torque_P3 = 0
        Else
            ObjStruct.Struct_Torque_P3 = out_Torque_P3
        End If


        If Double.IsInfinity(out_ArcOfContact_P1) = True Or Double.IsNaN(out_ArcOfContact_P1) = True Then
            ObjStruct.Struct_ArcOfContact_P1 = 0
        Else
            ObjStruct.Struct_ArcOfContact_P1 = out_ArcOfContact_P1
        End If

        If Double.IsInfinity(out_ArcOfContact_P2) = True Or Double.IsNaN(out_ArcOfContact_P2) = True Then
            ObjStruct.Struct_ArcOfContact_P2 = 0
        Else
            ObjStruct.Struct_ArcOfContact_P2 = out_ArcOfContact_P2
        End If

        If Double.IsInfinity(out_ArcOfContact_P3) = True Or Double.IsNaN(out_ArcOfContact_P3) = True Then
            ObjStruct.Struct_ArcOfContact_P3 = 0
        Else
            ObjStruct.Struct_ArcOfContact_P3 = out_ArcOfContact_P3
        End If

        If Double.IsInfinity(out_PitchDiameter_P1) = True Or Double.IsNaN(out_PitchDiameter_P1) = True Then
            ObjStruct.Struct_PitchDiameter_P1 = 0
        Else
            ObjStruct.Struct_PitchDiameter_P1 = out_PitchDiameter_P1
        End If

        If Double.IsInfinity(out_PitchDiameter_P2) = True Or Double.IsNaN(out_PitchDiameter_P2) = True Then
            ObjStruct.Struct_PitchDiameter_P2 = 0
        Else
            ObjStruct.Struct_PitchDiameter_P2 = out_PitchDiameter_P2
        End If

        If Double.IsInfinity(out_PitchDiameter_P3) = True Or Double.IsNaN(out_PitchDiameter_P3) = True Then
            ObjStruct.Struct_PitchDiameter_P3 = 0
        Else
            ObjStruct.Struct_PitchDiameter_P3 = out_PitchDiameter_P3
        End If


        If Double.IsInfinity(out_OutsideDiameter_P1) = True Or Double.IsNaN(out_OutsideDiameter_P1) = True Then
            ObjStruct.Struct_OutsideDiameter_P1 = 0
        Else
            ObjStruct.Struct_OutsideDiameter_P1 = out_OutsideDiameter_P1
        End If

        If Double.IsInfinity(out_OutsideDiameter_P2) = True Or Double.IsNaN(out_OutsideDiameter_P2) = True Then
            ObjStruct.Struct_OutsideDiameter_P2 = 0
        Else
            ObjStruct.Struct_OutsideDiameter_P2 = out_OutsideDiameter_P2
        End If

        If Double.IsInfinity(out_OutsideDiameter_P3) = True Or Double.IsNaN(out_OutsideDiameter_P3) = True Then
            ObjStruct.Struct_OutsideDiameter_P3 = 0
        Else
            ObjStruct.Struct_OutsideDiameter_P3 = out_OutsideDiameter_P3
        End If

        If Double.IsInfinity(out_CenterDistance_12) = True Or Double.IsNaN(out_CenterDistance_12) = True Then
            ObjStruct.Struct_CenterDistance_12 = 0
        Else
            ObjStruct.Struct_CenterDistance_12 = out_CenterDistance_12
        End If

        If Double.IsInfinity(out_CenterDistance_13) = True Or Double.IsNaN(out_CenterDistance_13) = True Then
            ObjStruct.Struct_CenterDistance_13 = 0
        Else
            ObjStruct.Struct_CenterDistance_13 = out_CenterDistance_13
        End If

        If Double.IsInfinity(out_CenterDistance_23) = True Or Double.IsNaN(out_CenterDistance_23) = True Then
            ObjStruct.Struct_CenterDistance_23 = 0
        Else
            ObjStruct.Struct_CenterDistance_23 = out_CenterDistance_23
        End If

        If Double.IsInfinity(out_CD12Corrected) = True Or Double.IsNaN(out_CD12Corrected) = True Then
            ObjStruct.Struct_CD12Corrected = 0
        Else
            ObjStruct.Struct_CD12Corrected = out_CD12Corrected
        End If

        If Double.IsInfinity(out_CD13Corrected) = True Or Double.IsNaN(out_CD13Corrected) = True Then
            ObjStruct.Struct_CD13Corrected = 0
        Else
            ObjStruct.Struct_CD13Corrected = out_CD13Corrected
        End If

        If Double.IsInfinity(out_CD23Corrected) = True Or Double.IsNaN(out_CD23Corrected) = True Then
            ObjStruct.Struct_CD23Corrected = 0
        Else
            ObjStruct.Struct_CD23Corrected = out_CD23Corrected
        End If

        If Double.IsInfinity(out_BeltPitch) = True Or Double.IsNaN(out_BeltPitch) = True Then
            ObjStruct.Struct_BeltPitch = 0
        Else
            ObjStruct.Struct_BeltPitch = out_BeltPitch
        End If

        If Double.IsInfinity(out_BTAngle) = True Or Double.IsNaN(out_BTAngle) = True Then
            ObjStruct.Struct_BTAngle = 0
        Else
            ObjStruct.Struct_BTAngle = out_BTAngle
        End If

        If Double.IsInfinity(out_BTHeight) = True Or Double.IsNaN(out_BTHeight) = True Then
            ObjStruct.Struct_BTHeight = 0
        Else
            ObjStruct.Struct_BTHeight = out_BTHeight
        End If

        If Double.IsInfinity(out_BTotalHeight) = True Or Double.IsNaN(out_BTotalHeight) = True Then
            ObjStruct.Struct_BTotalHeight = 0
        Else
            ObjStruct.Struct_BTotalHeight = out_BTotalHeight
        End If

        If Double.IsInfinity(out_BTTopWidth) = True Or Double.IsNaN(out_BTTopWidth) = True Then
            ObjStruct.Struct_BTTopWidth = 0
        Else
            ObjStruct.Struct_BTTopWidth = out_BTTopWidth
        End If

        If Double.IsInfinity(out_BTTopFilletRadius) = True Or Double.IsNaN(out_BTTopFilletRadius) = True Then
            ObjStruct.Struct_BTTopFilletRadius = 0
        Else
            ObjStruct.Struct_BTTopFilletRadius = out_BTTopFilletRadius
        End If

        If Double.IsInfinity(out_BTRootFilletRadius) = True Or Double.IsNaN(out_BTRootFilletRadius) = True Then
            ObjStruct.Struct_BTRootFilletRadius = 0
        Else
            ObjStruct.Struct_BTRootFilletRadius = out_BTRootFilletRadius
        End If


        If Double.IsInfinity(out_PTGrooveBottomWidth) = True Or Double.IsNaN(out_PTGrooveBottomWidth) = True Then
            ObjStruct.Struct_PTGrooveBottomWidth = 0
        Else
            ObjStruct.Struct_PTGrooveBottomWidth = out_PTGrooveBottomWidth
        End If

        If Double.IsInfinity(out_PTGrooveDepth) = True Or Double.IsNaN(out_PTGrooveDepth) = True Then
            ObjStruct.Struct_PTGrooveDepth = 0
        Else
            ObjStruct.Struct_PTGrooveDepth = out_PTGrooveDepth
        End If

        If Double.IsInfinity(out_PTGrooveAngle) = True Or Double.IsNaN(out_PTGrooveAngle) = True Then
            ObjStruct.Struct_PTGrooveAngle = 0
        Else
            ObjStruct.Struct_PTGrooveAngle = out_PTGrooveAngle
        End If

        If Double.IsInfinity(out_PTInsideRootRadius) = True Or Double.IsNaN(out_PTInsideRootRadius) = True Then
            ObjStruct.Struct_PTInsideRootRadius = 0
        Else
            ObjStruct.Struct_PTInsideRootRadius = out_PTInsideRootRadius
        End If

        If Double.IsInfinity(out_PTOutsideRoothRadius) = True Or Double.IsNaN(out_PTOutsideRoothRadius) = True Then
            ObjStruct.Struct_PTOutsideRoothRadius = 0
        Else
            ObjStruct.Struct_PTOutsideRoothRadius = out_PTOutsideRoothRadius
        End If

        If Double.IsInfinity(out_PNomWidth) = True Or Double.IsNaN(out_PNomWidth) = True Then
            ObjStruct.Struct_PNomWidth = 0
        Else
            ObjStruct.Struct_PNomWidth = out_PNomWidth
        End If

        If Double.IsInfinity(out_PFlangedWidth) = True Or Double.IsNaN(out_PFlangedWidth) = True Then
            ObjStruct.Struct_PFlangedWidth = 0
        Else
            ObjStruct.Struct_PFlangedWidth = out_PFlangedWidth
        End If

        If Double.IsInfinity(out_PUnFlangedWidth) = True Or Double.IsNaN(out_PUnFlangedWidth) = True Then
            ObjStruct.Struct_PUnFlangedWidth = 0
        Else
            ObjStruct.Struct_PUnFlangedWidth = out_PUnFlangedWidth
        End If

        If Double.IsInfinity(out_CalBeltTeeth) = True Or Double.IsNaN(out_CalBeltTeeth) = True Then
            ObjStruct.Struct_CalBeltTeeth = 0
        Else
            ObjStruct.Struct_CalBeltTeeth = out_CalBeltTeeth
        End If

        If Double.IsInfinity(out_StdBeltTeeth) = True Or Double.IsNaN(out_StdBeltTeeth) = True Then
            ObjStruct.Struct_StdBeltTeeth = 0
        Else
            ObjStruct.Struct_StdBeltTeeth = out_StdBeltTeeth
        End If


        If Double.IsInfinity(out_NoOfBeltTeeth) = True Or Double.IsNaN(out_NoOfBeltTeeth) = True Then
            ObjStruct.Struct_NOfBeltTeeth = 0
        Else
            ObjStruct.Struct_NOfBeltTeeth = out_NoOfBeltTeeth
        End If

        If Double.IsInfinity(out_TrRatio_12) = True Or Double.IsNaN(out_TrRatio_12) = True Then
            ObjStruct.Struct_TrRatio_12 = 0
        Else
            ObjStruct.Struct_TrRatio_12 = out_TrRatio_12
        End If

        If Double.IsInfinity(out_TrRatio_13) = True Or Double.IsNaN(out_TrRatio_13) = True Then
            ObjStruct.Struct_TrRatio_13 = 0
        Else
            ObjStruct.Struct_TrRatio_13 = out_TrRatio_13
        End If


        If Double.IsInfinity(out_InputPower) = True Or Double.IsNaN(out_InputPower) = True Then
            ObjStruct.Struct_InputPower = 0
        Else
            ObjStruct.Struct_InputPower = out_InputPower
        End If

        If Double.IsInfinity(out_DesignPower) = True Or Double.IsNaN(out_DesignPower) = True Then
            ObjStruct.Struct_DesignPower = 0
        Else
            ObjStruct.Struct_DesignPower = out_DesignPower
        End If
        If Double.IsInfinity(out_PowerRating) = True Or Double.IsNaN(out_PowerRating) = True Then
            ObjStruct.Struct_PowerRating = 0
        Else
            ObjStruct.Struct_PowerRating = out_PowerRating
        End If
        If Double.IsInfinity(out_BeltPitchLength) = True Or Double.IsNaN(out_BeltPitchLength) = True Then
            ObjStruct.Struct_BeltPitchLength = 0
        Else
            ObjStruct.Struct_BeltPitchLength = out_BeltPitchLength
        End If
        If Double.IsInfinity(out_stdBeltPitchLength) = True Or Double.IsNaN(out_stdBeltPitchLength) = True Then
            ObjStruct.Struct_StdBeltPitchLength = 0
        Else
            ObjStruct.Struct_StdBeltPitchLength = out_stdBeltPitchLength
        End If

        If Double.IsInfinity(out_BeltDesignation) = True Or Double.IsNaN(out_BeltDesignation) = True Then
            ObjStruct.Struct_BeltDesignation = 0
        Else
            ObjStruct.Struct_BeltDesignation = out_BeltDesignation
        End If

        If Double.IsInfinity(out_TeethInMesh) = True Or Double.IsNaN(out_TeethInMesh) = True Then
            ObjStruct.Struct_TeethInMesh = 0
        Else
            ObjStruct.Struct_TeethInMesh = out_TeethInMesh
        End If

        If Double.IsInfinity(out_TeethInMeshFactor) = True Or Double.IsNaN(out_TeethInMeshFactor) = True Then
            ObjStruct.Struct_TeethInMeshFactor = 0
        Else
            ObjStruct.Struct_TeethInMeshFactor = out_TeethInMeshFactor
        End If

        If Double.IsInfinity(out_WidthFactor) = True Or Double.IsNaN(out_WidthFactor) = True Then
            ObjStruct.Struct_WidthFactor = 0
        Else
            ObjStruct.Struct_WidthFactor = out_WidthFactor
        End If
        If Double.IsInfinity(out_TangentialForce) = True Or Double.IsNaN(out_TangentialForce) = True Then
            ObjStruct.Struct_TangentialForce = 0
        Else
            ObjStruct.Struct_TangentialForce = out_TangentialForce
        End If

        If Double.IsInfinity(out_CentrifugalForce) = True Or Double.IsNaN(out_CentrifugalForce) = True Then
            ObjStruct.Struct_CentrifugalForce = 0
        Else
            ObjStruct.Struct_CentrifugalForce = out_CentrifugalForce
        End If

        If Double.IsInfinity(out_TotalTensileForce) = True Or Double.IsNaN(out_TotalTensileForce) = True Then
            ObjStruct.Struct_TotalTensileForce = 0
        Else
            ObjStruct.Struct_TotalTensileForce = out_TotalTensileForce
        End If

        If Double.IsInfinity(out_circumferetialVelocity) = True Or Double.IsNaN(out_circumferetialVelocity) = True Then
            ObjStruct.Struct_circumferetialVelocity = 0
        Else
            ObjStruct.Struct_circumferetialVelocity = out_circumferetialVelocity
        End If
        If Double.IsInfinity(out_StrengthCheck) = True Or Double.IsNaN(out_StrengthCheck) = True Then
            ObjStruct.Struct_StrengthCheck = 0
        Else
            ObjStruct.Struct_StrengthCheck = out_StrengthCheck
        End If

        If Double.IsInfinity(out_AllowableLoad) = True Or Double.IsNaN(out_AllowableLoad) = True Then
            ObjStruct.Struct_AllowableLoad = 0
        Else
            ObjStruct.Struct_AllowableLoad = out_AllowableLoad
        End If

        If Double.IsInfinity(out_CalculatedLoad) = True Or Double.IsNaN(out_CalculatedLoad) = True Then
            ObjStruct.Struct_CalculatedLoad = 0
        Else
            ObjStruct.Struct_CalculatedLoad = out_CalculatedLoad
        End If

        If Double.IsInfinity(out_TableLoad) = True Or Double.IsNaN(out_TableLoad) = True Then
            ObjStruct.Struct_TableLoad = 0
        Else
            ObjStruct.Struct_TableLoad = out_TableLoad
        End If

        ' The room for a hub is the outside diameter less twice the groove depth: 30.00 and 1.00
        ' leave 28.00, so a mounting hub diameter of 30 records code 14.
        objHub(0) = ObjStruct.Struct_OutsideDiameter_P1 - (2 * ObjStruct.Struct_PTGrooveDepth)
        objHub(1) = ObjStruct.Struct_OutsideDiameter_P2 - (2 * ObjStruct.Struct_PTGrooveDepth)
        objHub(2) = ObjStruct.Struct_OutsideDiameter_P3 - (2 * ObjStruct.Struct_PTGrooveDepth)
        ' Two pulleys check hubs 1 and 2, and three pulleys check all three. Any other pulley
        ' count sets neither the failure codes nor the geometry flag.
        If gNoOfPulleys = 2 Then
            If gMountingHD_1 > objHub(0) Then
                ObjStruct.Struct_IsGeometryFail = True

                FailureNumber = 14
                FailureString = FailureString & FailureNumber & "##"
            End If
            If gMountingHD_2 > objHub(1) Then
                ObjStruct.Struct_IsGeometryFail = True

                FailureNumber = 15
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ObjStruct.Struct_IsGeometryFail = False Then
                ' A zero in any key dimension also marks the geometry as failed, but without
                ' adding a failure code. This test reads the raw fields rather than the cleaned
                ' structure.
                If out_NoOfTeeth_P1 = 0 Or out_NoOfTeeth_P2 = 0 Or out_OutsideDiameter_P1 = 0 Or out_OutsideDiameter_P2 = 0 Or out_PTGrooveDepth = 0 Or out_PTGrooveBottomWidth = 0 Or out_PTGrooveAngle = 0 Or out_PNomWidth = 0 Or out_PitchDiameter_P1 = 0 Or out_PitchDiameter_P2 = 0 Then
                    ObjStruct.Struct_IsGeometryFail = True
                End If
            End If
        ElseIf gNoOfPulleys = 3 Then
            If gMountingHD_1 > objHub(0) Then
                ObjStruct.Struct_IsGeometryFail = True

                FailureNumber = 14
                FailureString = FailureString & FailureNumber & "##"
            End If
            If gMountingHD_2 > objHub(1) Then
                ObjStruct.Struct_IsGeometryFail = True

                FailureNumber = 15
                FailureString = FailureString & FailureNumber & "##"
            End If
            If gMountingHD_3 > objHub(2) Then
                ObjStruct.Struct_IsGeometryFail = True

                FailureNumber = 16
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ObjStruct.Struct_IsGeometryFail = False Then
                If out_NoOfTeeth_P1 = 0 Or out_NoOfTeeth_P2 = 0 Or out_NoOfTeeth_P3 = 0 Or out_OutsideDiameter_P1 = 0 Or out_OutsideDiameter_P2 = 0 Or out_OutsideDiameter_P3 = 0 Or out_PTGrooveDepth = 0 Or out_PTGrooveBottomWidth = 0 Or out_PTGrooveAngle = 0 Or out_PNomWidth = 0 Or out_PitchDiameter_P1 = 0 Or out_PitchDiameter_P2 = 0 Or out_PitchDiameter_P3 = 0 Then
                    ObjStruct.Struct_IsGeometryFail = True
                End If
            End If
        End If
        ' FailureString is copied last so that it includes the hub codes appended above.
        ObjStruct.Struct_FailureString = FailureString
        GetOutputsAll = ObjStruct
    End Function
    ''' <summary>
    ''' Maps section IDs 0 to 23 to a type code and, as a side effect, sets the per-section limits
    ''' and column indexes that getBteeth and the limit checks read. gStandardChoosen is not
    ''' consulted. Any other ID returns Nothing and leaves those fields unchanged.
    ''' </summary>
    Private Function getBeltType(ByVal gStandardChoosen As Int16, ByVal gSectionID As Int16) As String

        Select Case gSectionID
            Case 0
                getBeltType = "MXL012"
            Case 1
                getBeltType = "MXL019"
            Case 2
                getBeltType = "MXL025"
            Case 3
                getBeltType = "XXL012"
            Case 4
                getBeltType = "XXL019"
            Case 5
                getBeltType = "XXL025"
            Case 6
                getBeltType = "XL025"
            Case 7
                getBeltType = "XL031"
            Case 8
                getBeltType = "XL037"
            Case 9
                getBeltType = "L050"
            Case 10
                getBeltType = "L075"
            Case 11
                getBeltType = "L100"
            Case 12
                getBeltType = "H075"
            Case 13
                getBeltType = "H100"
            Case 14
                getBeltType = "H150"
            Case 15
                getBeltType = "H200"
            Case 16
                getBeltType = "H300"
            Case 17
                getBeltType = "XH200"
            Case 18
                getBeltType = "XH300"
            Case 19
                getBeltType = "XH400"
            Case 20
                getBeltType = "XXH200"
            Case 21
                getBeltType = "XXH300"
            Case 22
                getBeltType = "XXH400"
            Case 23
                getBeltType = "XXH500"
        End Select


        ' The sections fall into groups that share limits and a column index; for example, section
        ' 13 belongs to group 12–16 with a limit of 340 belt teeth and BeltIndex 4.
        Select Case gSectionID
            Case 0, 1, 2
                MaxBeltTeeth = 250
                MaxPulleyTeeth = 72
                BeltIndex = 0
                PulleyIndex = 7
                Temp_BeltMass = 0.03
                Temp_TableLoad = 135
            Case 3, 4, 5
                MaxBeltTeeth = 130
                MaxPulleyTeeth = 72
                BeltIndex = 1
                PulleyIndex = 8
                Temp_BeltMass = 0.04
                Temp_TableLoad = 155
            Case 6, 7, 8
                MaxBeltTeeth = 160
                MaxPulleyTeeth = 120
                BeltIndex = 2
                PulleyIndex = 9
                Temp_BeltMass = 0.068
                Temp_TableLoad = 182
            Case 9, 10, 11
                MaxBeltTeeth = 160
                MaxPulleyTeeth = 120
                BeltIndex = 3
                PulleyIndex = 10
                Temp_BeltMass = 0.096
                Temp_TableLoad = 244
            Case 12, 13, 14, 15, 16
                MaxBeltTeeth = 340
                MaxPulleyTeeth = 156
                BeltIndex = 4
                PulleyIndex = 11
                Temp_BeltMass = 0.133
                Temp_TableLoad = 623
            Case 17, 18, 19
                MaxBeltTeeth = 200
                MaxPulleyTeeth = 156
                BeltIndex = 5
                PulleyIndex = 12
                Temp_BeltMass = 0.312
                Temp_TableLoad = 849
            Case 20, 21, 22, 23
                MaxBeltTeeth = 144
                MaxPulleyTeeth = 156
                BeltIndex = 6
                PulleyIndex = 13
                Temp_BeltMass = 0.402
                Temp_TableLoad = 1040
        End Select
    End Function

    ''' <summary>
    ''' Reads one length column for a groove profile and section and compares the given pitch length
    ''' with its first entry. Only gStandardChoosen 2 sets the query text; any other value reuses
    ''' whatever text Tempstr2 still holds from an earlier call.
    ''' </summary>
    Public Function getStdCBL(ByVal gStandardChoosen As Int16, ByVal gGrooveProfile As Int16, ByVal gSectionID As Int16, ByVal cOut_BeltPitchLength As Double, ByVal gBL_Max As Double) As Double
        Dim DataAdapter1 As New SQLiteDataAdapter
        Dim Tempvar1 As Double
        Dim Tempvar2 As Double
        Dim DataSet1 As New DataSet()
        Dim SqlCommand As New SQLiteCommand

        ' The result is cleared on entry and is set again only in the first branch below.
        out_stdBeltPitchLength = 0
        If gStandardChoosen = 2 Then
            If gGrooveProfile = 1 Then ' Classical VBelts
                If gSectionID = 0 Then
                    Tempstr2 = "select Y from VBelts_BeltLenghts"
                ElseIf gSectionID = 1 Then
                    Tempstr2 = "select Z from VBelts_BeltLenghts"
                ElseIf gSectionID = 2 Then
                    Tempstr2 = "select A from VBelts_BeltLenghts"
                ElseIf gSectionID = 3 Then
                    Tempstr2 = "select B from VBelts_BeltLenghts"
                ElseIf gSectionID = 4 Then
                    Tempstr2 = "select C from VBelts_BeltLenghts"
                ElseIf gSectionID = 5 Then
                    Tempstr2 = "select D from VBelts_BeltLenghts"
                ElseIf gSectionID = 6 Then
                    Tempstr2 = "select E from VBelts_BeltLenghts"
                End If
            ElseIf gGrooveProfile = 2 Then ' Narrow VBelts
                If gSectionID = 0 Then
                    Tempstr2 = "select SPZ from VBelts_BeltLenghts"
                ElseIf gSectionID = 1 Then
                    Tempstr2 = "select  SPA from VBelts_BeltLenghts"
                ElseIf gSectionID = 2 Then
                    Tempstr2 = "select SPB from VBelts_BeltLenghts"
                ElseIf gSectionID = 3 Then
                    Tempstr2 = "select SPC from VBelts_BeltLenghts"
                End If
            End If
        End If

        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr2
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        Tempvar2 = DataSet1.Tables(0).Rows(0)(0)
        ' A length at or below the first listed length records code 14 and returns that first
        ' length.
        If (Val(cOut_BeltPitchLength) <= Val(Tempvar2)) Then
            FailureNumber = 14
            FailureString = FailureString & FailureNumber & "##"
            out_stdBeltPitchLength = Val(Tempvar2)
        ElseIf (Tempvar2 <> gBL_Max) Then
            Tempvar2 = DataSet1.Tables(0).Rows(0)(0)
            Tempvar1 = DataSet1.Tables(0).Rows(1)(0)
            For l As Integer = 0 To DataSet1.Tables(0).Rows.Count - 1 Step 1
                If Tempvar2 = gBL_Max Then
                    Exit For
                End If
            Next l
        End If

        getStdCBL = out_stdBeltPitchLength
    End Function

    ''' <summary>
    ''' Returns the standard tooth count in the row just before the first value at or above
    ''' cOut_BeltTeeth. With a column of 80, 90 and 100, a count of 93.4 returns 90. A count above
    ''' every value returns the last value read.
    ''' </summary>
    Public Function getPreviousBTeeth(ByVal gStandardChoosen As Int16, ByVal gBelIndex As Int16, ByVal cOut_BeltTeeth As Double) As Double
        Dim DataAdapter1 As New SQLiteDataAdapter
        Dim Temp As Double
        Dim Tempvar1 As Double
        Dim Tempvar2 As Double
        Dim Tempvar3 As Double
        Dim DataSet1 As New DataSet()
        Dim SqlCommand As New SQLiteCommand

        ' The full table is read, and the column is chosen by gBelIndex.
        Tempstr1 = "select *from SynBelt_teeth"
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Tempstr1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        For j As Integer = 0 To DataSet1.Tables(0).Rows.Count - 1 Step 1
            Temp = DataSet1.Tables(0).Rows(j)(gBelIndex)
            If Temp >= cOut_BeltTeeth Then
                Temp = DataSet1.Tables(0).Rows(j - 1)(gBelIndex)
                Exit For
            End If
        Next j
        getPreviousBTeeth = Temp

    End Function

    ''' <summary>
    ''' Handles a three-pulley drive with all distances given. It checks the minimum distances
    ''' (codes 5, 6, 7) and fouling (codes 11, 9), computes the belt length, and picks a standard
    ''' tooth count (code 10 when over the limit). If no code has been recorded in this run, it then
    ''' corrects the flagged distance through getCD_3 and checks fouling again.
    ''' </summary>
    Public Function Criteria_1(ByVal t1StdChoosen As Int16, ByVal t1SectionID As Int16, ByVal t1BeltThkabovePCD As Double, ByVal t1PitchDiameter_P1 As Double, ByVal t1PitchDiameter_P2 As Double, ByVal t1PitchDiameter_P3 As Double, ByVal t1CenterDistance12 As Double, ByVal t1CenterDistance13 As Double, ByVal t1CenterDistance23 As Double, ByVal t1CDFlag13 As Integer, ByVal t1CDFlag23 As Integer)
        out_PitchDiameter_P1 = t1PitchDiameter_P1
        out_PitchDiameter_P2 = t1PitchDiameter_P2
        out_PitchDiameter_P3 = t1PitchDiameter_P3

        out_CenterDistance_12 = t1CenterDistance12
        out_CenterDistance_13 = t1CenterDistance13
        out_CenterDistance_23 = t1CenterDistance23

        ' In the three-pulley case, the margin added to the minimum distance is BeltThkabovePCD,
        ' not the tooth term used for two pulleys. Diameters of 32.34 and 64.68 give 53.36 plus
        ' that margin.
        MinCD_12 = 0.55 * (t1PitchDiameter_P1 + out_PitchDiameter_P2) + t1BeltThkabovePCD
        MinCD_13 = 0.55 * (t1PitchDiameter_P1 + out_PitchDiameter_P3) + t1BeltThkabovePCD
        MinCD_23 = 0.55 * (out_PitchDiameter_P2 + out_PitchDiameter_P3) + t1BeltThkabovePCD

        If Val(MinCD_12) > Val(t1CenterDistance12) Then
            FailureNumber = 5
            FailureString = FailureString & FailureNumber & "##"
        End If
        If Val(MinCD_13) > Val(t1CenterDistance13) Then
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If
        If Val(MinCD_23) > Val(t1CenterDistance23) Then
            FailureNumber = 7
            FailureString = FailureString & FailureNumber & "##"
        End If

        Dim Tempvar3 As Double
        ' The longest allowed belt is MaxBeltTeeth × pitch; for sections 12 to 16 this is 340 ×
        ' pitch.
        Tempvar3 = MaxBeltTeeth * out_BeltPitch


        ' On −1, the angles at pulleys 1 and 2 are acute and the length is computed directly. On
        ' 0, code 11 is recorded. Otherwise the length is computed only if the foul length reaches
        ' half of out_OutsideDiameter_P1, and code 9 is recorded if it does not.
        FoulLength = getFoulLength(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13)
        If FoulLength = -1 Then
            out_BeltPitchLength = getCBL_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3)


        ElseIf FoulLength = 0 Then
            FailureNumber = 11
            FailureString = FailureString & FailureNumber & "##"
        ElseIf FoulLength <> 0 Then
            If FoulLength < (out_OutsideDiameter_P1 / 2) Then
                FailureNumber = 9
                FailureString = FailureString & FailureNumber & "##"
            Else
                out_BeltPitchLength = getCBL_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3)
            End If
        End If

        ' When a fouling failure skipped the length calculation, out_BeltPitchLength still holds
        ' its earlier value, and the tooth count is taken from that value.
        out_CalBeltTeeth = out_BeltPitchLength / out_BeltPitch

        If out_BeltPitchLength > Tempvar3 Then
            FailureNumber = 10
            FailureString = FailureString & FailureNumber & "##"

        Else
            Try
                out_NoOfBeltTeeth = getBteeth(BeltIndex, out_CalBeltTeeth)
                out_stdBeltPitchLength = out_NoOfBeltTeeth * out_BeltPitch
                ' The designation is the standard length / 2.54: 90 teeth at 5.08 give 457.2 and a
                ' designation of 180. This matches the two-pulley rule, teeth × pitch / 25.4 × 10.
                out_BeltDesignation = Math.Round(out_stdBeltPitchLength / (2.54))

            Catch ex As Exception
                ' An exception here is shown in a message box, and the method carries on with
                ' whatever values were set before the throw.
                MsgBox(ex.Message)
            End Try
        End If

        ' Any code already in FailureString, including the codes from this method, skips the
        ' correction. When both flags are 1, only CD13 is corrected.
        If FailureString = "" Then
            If t1CDFlag13 = 1 Then
                out_CenterDistance_13 = out_CenterDistance_13

                ' The corrected distance goes to out_CD13Corrected, while out_CenterDistance_13
                ' keeps the given value. The fouling check is then repeated with the corrected
                ' distance.
                out_CD13Corrected = getCD_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_stdBeltPitchLength, t1CDFlag13, t1CDFlag23, t1StdChoosen, t1SectionID, MinCD_23, MinCD_13, out_CalBeltTeeth, 1)
                FoulLength = getFoulLength(out_CenterDistance_12, out_CenterDistance_23, out_CD13Corrected)
                If FoulLength <> -1 Then
                    If FoulLength = 0 Then
                        FailureNumber = 11
                        FailureString = FailureString & FailureNumber & "##"
                    ElseIf FoulLength <> 0 Then
                        If FoulLength < (out_OutsideDiameter_P1 / 2) Then
                            FailureNumber = 9
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If

            ElseIf t1CDFlag23 = 1 Then
                out_CenterDistance_23 = out_CenterDistance_23

                ' The CD23 correction mirrors the CD13 one: it writes out_CD23Corrected and checks
                ' fouling again with the corrected distance.
                out_CD23Corrected = getCD_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_stdBeltPitchLength, t1CDFlag13, t1CDFlag23, t1StdChoosen, t1SectionID, MinCD_23, MinCD_13, out_CalBeltTeeth, 1)
                FoulLength = getFoulLength(out_CenterDistance_12, out_CD23Corrected, out_CenterDistance_13)
                If FoulLength <> -1 Then
                    If FoulLength = 0 Then
                        FailureNumber = 11
                        FailureString = FailureString & FailureNumber & "##"
                    ElseIf FoulLength <> 0 Then
                        If FoulLength < (out_OutsideDiameter_P1 / 2) Then
                            FailureNumber = 9
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Handles a three-pulley drive whose belt designation is given while CD12 and CD13 are fixed.
    ''' It checks the CD12 and CD13 minimums (codes 5, 6), starts CD23 at its minimum, records code
    ''' 12 if even that needs a longer belt and code 10 if the belt exceeds the limit, and otherwise
    ''' grows CD23 through getCD_3 to fit the belt.
    ''' </summary>
    Public Function Criteria_2(ByVal t2StdChoosen As Int16, ByVal t2SectionID As Int16, ByVal t2BeltThkabovePCD As Double, ByVal t2PitchDiameter_P1 As Double, ByVal t2PitchDiameter_P2 As Double, ByVal t2PitchDiameter_P3 As Double, ByVal t2CenterDistance12 As Double, ByVal t2CenterDistance13 As Double, ByVal t2BeltDesignation As Double, ByVal t2CDFlag13 As Integer, ByVal t2CDFlag23 As Integer)
        out_PitchDiameter_P1 = t2PitchDiameter_P1
        out_PitchDiameter_P2 = t2PitchDiameter_P2
        out_PitchDiameter_P3 = t2PitchDiameter_P3

        out_CenterDistance_12 = t2CenterDistance12
        out_CenterDistance_13 = t2CenterDistance13


        MinCD_12 = 0.55 * (t2PitchDiameter_P1 + out_PitchDiameter_P2) + t2BeltThkabovePCD
        MinCD_13 = 0.55 * (t2PitchDiameter_P1 + out_PitchDiameter_P3) + t2BeltThkabovePCD
        MinCD_23 = 0.55 * (out_PitchDiameter_P2 + out_PitchDiameter_P3) + t2BeltThkabovePCD

        If Val(MinCD_12) > Val(t2CenterDistance12) Then
            FailureNumber = 5
            FailureString = FailureString & FailureNumber & "##"
        End If
        If Val(MinCD_13) > Val(t2CenterDistance13) Then
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If


        Dim tempvar3 As Double
        tempvar3 = MaxBeltTeeth * out_BeltPitch

        ' The length comes from the designation: 180 × 2.54 = 457.2, which at a pitch of 5.08
        ' gives 90 teeth. The count is not rounded to a standard one.
        out_BeltPitchLength = t2BeltDesignation * 2.54
        out_NoOfBeltTeeth = out_BeltPitchLength / out_BeltPitch
        ' Starting CD23 at its minimum makes the following check a test of whether the given belt
        ' fits at all.
        out_CenterDistance_23 = MinCD_23
        out_CalBeltTeeth = getCBL_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3) / out_BeltPitch

        ' Code 12 means the geometry at the minimum CD23 already needs more teeth than the given
        ' belt has.
        If out_CalBeltTeeth > out_NoOfBeltTeeth Then
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
        End If
        out_stdBeltPitchLength = out_NoOfBeltTeeth * out_BeltPitch
        If out_stdBeltPitchLength > tempvar3 Then
            FailureNumber = 10
            FailureString = FailureString & FailureNumber & "##"
        End If
        If FailureString = "" Then
            ' The flags are forced so that CD23 is always the distance that moves, whatever flags
            ' the caller passed. CriteriaFlag 2 sends an over-long start straight to the
            ' step-back.
            t2CDFlag13 = 0
            t2CDFlag23 = 1
            ' The searched distance is written to out_CenterDistance_23 itself; out_CD23Corrected
            ' is left untouched on this path.
            out_CenterDistance_23 = getCD_3(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13, out_PitchDiameter_P1, out_PitchDiameter_P2, out_PitchDiameter_P3, out_BeltPitchLength, t2CDFlag13, t2CDFlag23, t2StdChoosen, t2SectionID, MinCD_23, MinCD_13, out_NoOfBeltTeeth, 2)
            FoulLength = getFoulLength(out_CenterDistance_12, out_CenterDistance_23, out_CenterDistance_13)
            If FoulLength <> -1 Then
                If FoulLength = 0 Then
                    FailureNumber = 11
                    FailureString = FailureString & FailureNumber & "##"
                ElseIf FoulLength <> 0 Then
                    If FoulLength < (out_OutsideDiameter_P1 / 2) Then
                        FailureNumber = 9
                        FailureString = FailureString & FailureNumber & "##"
                    End If
                End If
            End If

        End If

    End Function
End Module
