' Runs the V-belt calculation. It opens a database connection for the chosen standard and clears
' the shared failure state. It then passes the inputs to the two- or three-pulley preparation
' routine and returns the structure built by GetOutputsAll. Which arguments reach the preparation
' routine depends on two flags: DMethodFlag chooses between given pitch diameters (0) and
' transmission ratios (1), and DCriteriaFlag chooses between a given center distance (0) and a
' given belt pitch length (1). The connection and failure values live in module-level fields, and
' the Finally block releases them on every exit path.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Convert
Imports System.Double
Imports System.Data
Imports System.Data.SqlClient
Imports VB=Microsoft.VisualBasic
Imports SeerCommon.ExceptionClass
Imports PriteRa.clsVBeltsC.Struct_VBeltsOutputs
Imports System
Imports PriteRa.clsVBeltsC
Imports PriteRa.VBelts

Partial Module VBelts_Cal

    Private E1 As Double
    Private E2 As Double
    Private E3 As Double
    Private B_density As Double
    Private B_CsArea As Double

    Private A_var As Double
    Private B_var As Double
    Private C_var As Double
    Private Dia_dr As Double
    Private Kb, Kd As Double

    ' regional Settings - Declaration
    ''' Purpose : To display numbers based on regional currency symbol
    Private regionalObj As SEERCommon.SEERReginalSetttingsClass = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
    ' regional Settings - Declaration

    Private str1, str2, str3 As String
    Private Tempstr1 As String
    Private Tempstr2 As String
    Private Tempstr3 As String
    Private BeltType As String

    ''' <summary>
    ''' These module-level values are shared by the routines of this partial module instead of being
    ''' passed as arguments, so they keep their values from one call of Calculate to the next.
    ''' </summary>
    Private CPW, Mu, X, E_x, L_Exp, R_Exp As Double
    Private Start_PitchDia, End_PitchDia, Start_PowerPitchDia, End_PowerPitchDia As Double
    Private PowerDia_Limit As Integer
    Private Max_SpeedLimit As Double
    Private SpeedRange As Short

    Private tblName1, tblName2, tblName3 As String

    Private i As Short
    Private Ret As Double

    ''' <summary>
    ''' If no connection can be opened, this exits early with the function's unassigned default
    ''' value. If anything throws, only Struct_FailureString is set on the returned value.
    ''' </summary>
    Function Calculate(ByVal DCriteriaFlag As Short, ByVal DMethodFlag As Short, ByVal LoadFlag As Short, ByVal Power As Double, ByVal Torque As Double, ByVal Speed As Double, ByVal Efficiency As Double, ByVal ServiceFactor As Double, ByVal SectionID As Short, _
     ByVal TrRatio12 As Double, ByVal TrRatio13 As Double, ByVal PitchDia_P1 As Double, ByVal PitchDia_P2 As Double, ByVal PitchDia_P3 As Double, ByVal BeltNo As Short, ByVal CenterDistance12 As Double, ByVal CenterDistance13 As Double, _
     ByVal CenterDistance23 As Double, ByVal BeltPitchLength As Double, ByVal NoOfPulleys As Short, ByVal stdChoosen As Integer, ByVal GrooveProfile As Short, ByVal CDFlag13 As Integer, ByVal CDFlag23 As Integer, ByVal MountingHD_1 As Double, ByVal MountingHD_2 As Double, ByVal MountingHD_3 As Double) As clsVBeltsC.Struct_VBeltsOutputs
        Try

            ''' Purpose : To display numbers based on regional currency symbol
            regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            ' regional Settings - Declaration
            dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")

            ' stdChoosen selects the connection. It stays open for the whole calculation and is
            ' closed only in the Finally block.
            rado = dbObj.OpenConnection(stdChoosen)

            ' These are reset on every run so a failure from an earlier call does not carry into
            ' this one. The Catch block appends to whatever FailureString holds when the exception
            ' is raised.
            FailureString = ""
            FailureNumber = 0

            ' With no connection nothing is calculated, and Exit Function still passes through
            ' Finally.
            If IsNothing(rado) Then
                If Not IsNothing(rado) AndAlso rado.State = ConnectionState.Open Then rado.Close()
                Exit Function
            End If
            '--- Calculation Type conditions for two pulley (Design Method / Design criteria)  program

            If NoOfPulleys = 2 Then
                ' For two pulleys, the argument after PitchDia_P1 is PitchDia_P2 when DMethodFlag
                ' is 0 and TrRatio12 when it is 1. The argument after BeltNo is CenterDistance12
                ' when DCriteriaFlag is 0 and BeltPitchLength when it is 1. For example,
                ' DCriteriaFlag 1 with DMethodFlag 0 sends PitchDia_P2 and BeltPitchLength. Flag
                ' values other than 0 or 1 match no branch, so no preparation runs.
                If DCriteriaFlag = 0 And DMethodFlag = 0 Then ' Note as pitch diameter is actual,dr is calculated on which BL will be calculated
                    prepVBelts_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency, ServiceFactor, SectionID, PitchDia_P1, PitchDia_P2, BeltNo, CenterDistance12, GrooveProfile)
                ElseIf DCriteriaFlag = 1 And DMethodFlag = 0 Then
                    prepVBelts_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency, ServiceFactor, SectionID, PitchDia_P1, PitchDia_P2, BeltNo, BeltPitchLength, GrooveProfile)
                ElseIf DCriteriaFlag = 0 And DMethodFlag = 1 Then
                    prepVBelts_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency, ServiceFactor, SectionID, PitchDia_P1, TrRatio12, BeltNo, CenterDistance12, GrooveProfile)
                ElseIf DCriteriaFlag = 1 And DMethodFlag = 1 Then
                    prepVBelts_CD_2(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency, ServiceFactor, SectionID, PitchDia_P1, TrRatio12, BeltNo, BeltPitchLength, GrooveProfile)
                End If
            ElseIf NoOfPulleys = 3 Then
                '********************For Three Pulleys*****************************************
                If DCriteriaFlag = 0 And DMethodFlag = 0 Then ' Note as pitch diameter is actual,dr is calculated on which BL will be calculated
                    ' Three pulleys follow the same pattern. Method 1 replaces PitchDia_P2 and
                    ' PitchDia_P3 with TrRatio12 and TrRatio13. Criterion 1 replaces
                    ' CenterDistance23 with BeltPitchLength, while CenterDistance12 and
                    ' CenterDistance13 are passed in all four branches. CDFlag13 and CDFlag23 go
                    ' through unchanged.
                    Ret = prepVBelts_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency, ServiceFactor, SectionID, PitchDia_P1, PitchDia_P2, PitchDia_P3, BeltNo, CenterDistance12, CenterDistance13, CenterDistance23, GrooveProfile, CDFlag13, CDFlag23)
                ElseIf DCriteriaFlag = 1 And DMethodFlag = 0 Then
                    Ret = prepVBelts_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency, ServiceFactor, SectionID, PitchDia_P1, PitchDia_P2, PitchDia_P3, BeltNo, CenterDistance12, CenterDistance13, BeltPitchLength, GrooveProfile, CDFlag13, CDFlag23)
                ElseIf DCriteriaFlag = 0 And DMethodFlag = 1 Then
                    Ret = prepVBelts_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency, ServiceFactor, SectionID, PitchDia_P1, TrRatio12, TrRatio13, BeltNo, CenterDistance12, CenterDistance13, CenterDistance23, GrooveProfile, CDFlag13, CDFlag23)
                ElseIf DCriteriaFlag = 1 And DMethodFlag = 1 Then
                    Ret = prepVBelts_CD_3(stdChoosen, DCriteriaFlag, DMethodFlag, LoadFlag, Power, Torque, Speed, Efficiency, ServiceFactor, SectionID, PitchDia_P1, TrRatio12, TrRatio13, BeltNo, CenterDistance12, CenterDistance13, BeltPitchLength, GrooveProfile, CDFlag13, CDFlag23)
                End If
            End If
            ' This runs for any NoOfPulleys value, including counts other than 2 or 3 where no
            ' preparation routine was called. The mounting heights are used only here.
            Return GetOutputsAll(MountingHD_1, MountingHD_2, MountingHD_3, NoOfPulleys)
        Catch ex As Exception
            ' A calculation that throws is reported as failure 4, "The inputs are not valid."
            Calculate.Struct_FailureString = FailureString & 4 & "##"
        Finally
            ' Closing here covers the normal return, the early exit and the exception path. The
            ' objects are then cleared, and the next call creates fresh ones at the start of the
            ' Try block.
            If Not IsNothing(rado) AndAlso rado.State = ConnectionState.Open Then rado.Close()
            rado = Nothing
            regionalObj = Nothing
            dbObj = Nothing
        End Try

    End Function
End Module
