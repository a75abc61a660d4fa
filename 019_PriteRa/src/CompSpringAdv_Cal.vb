' Sizes and checks helical compression springs. A_CALCULATE clears every module field, loads the
' standard's limits through SetVar, opens the database connection and dispatches to one of eight
' routines by loading, design criterion and design method. The search routines walk wire rows from
' a table and then spring indices or strokes until the chosen tests pass; the given-spring
' routines compute deflections or forces once. Every routine keeps its values in shared module
' fields, appends failure codes to FailureString and ends with GetOutputsAll, which copies those
' fields into the output structure and reports infinite or NaN values as 0.
Option Explicit On

Imports System.Data.SQLite
Imports SEERCommon

Friend Module CompSpringAdv_Cal
    Private Const PI As Double = 3.141592653589793

    ''' <summary>
    ''' Shared by all routines and all calls. Each routine points SqlCommand at rado, sets its
    ''' query, fills DataSet1 through DataAdapter1 and then reads Tables(0). CLEAR_ALL_VAR replaces
    ''' DataSet1 at the start of every call, so a fill never lands beside rows from an earlier
    ''' query.
    ''' </summary>
    Private rado As New SQLiteConnection, DataAdapter1 As New SQLiteDataAdapter, DataSet1 As New DataSet, SqlCommand As New SQLiteCommand

    ''' <summary>
    ''' Limits loaded by SetVar from the standard and coil process. OD_Var bounds the outer diameter
    ''' (failure 6), UL_Var the free length (failure 7), LN_Var is the least number of active coils
    ''' (failure 4) and SI_Var the largest spring index (failure 8).
    ''' </summary>
    Dim OD_Var As Double, UL_Var As Double, LN_Var As Double, SI_Var As Double
    ''' <summary>
    ''' SI is both the spring index tried in the search loops and the index that gets reported.
    ''' MinimumWireDia is the smallest wire row accepted when cbocoilprocess_1 = 1. FullLength and
    ''' PreLength are the spring lengths at full force and at preload force.
    ''' </summary>
    Dim SI As Double, MinimumWireDia As Double, FullLength As Double, PreLength As Double
    ''' <summary>
    ''' Pst is the permissible shear stress, derived from Uts and the safety factor fs. St is the
    ''' working stroke between the two forces. DFmin and DFmax are the deflections from free length
    ''' at Fmin and at FMax, and every routine keeps DFmax = DFmin + St.
    ''' </summary>
    Dim Fmin As Double, FMax As Double, Uts As Double, Pst As Double, St As Double, G As Double, DFmin As Double, DFmax As Double
    Dim Ast As Double, WF As Double
    Dim SST As Double, FSD As Double
    Dim Pitch As Double, SDL As Double, Bukl As Double, SMin As Double
    Dim WD As Double, SI_1 As Double
    ''' <summary>
    ''' Geometry of the current candidate: lwd is the wire diameter and lsd the mean coil diameter,
    ''' either SI × lwd or taken from an entered diameter. lFL is the free length and LN the total
    ''' coil count (active coils + 2 once computed). nd is the end diameter, which also bounds the
    ''' pass counter W_Cnt.
    ''' </summary>
    Dim fs As Double, lsd As Double, lFL As Double, LN As Double, lcdn As Double, lwd As Double, nd As Double
    Dim Uval As Double, Lval As Double
    Dim SSE As Double, MF As Double
    ''' <summary>
    ''' Fatigue values used by the loading-2 routines. MF is the mean force and MTS its corrected
    ''' stress. TSA and SMN_cal are two lower stress bounds, and the larger of them is subtracted
    ''' from Pst to give S_Range. Fmax_cal is the corrected stress at FMax, compared with Pst or
    ''' with S_Range.
    ''' </summary>
    Dim MTS As Double, TSA As Double, SMN_cal As Double, S_Range As Double, Fmax_cal As Double
    ''' <summary>
    ''' W_Cnt counts full passes over the wire rows. r is pitch over mean diameter for the last
    ''' index tried and is read after the index loop. The three ratios are used only by design
    ''' method 1.
    ''' </summary>
    Dim W_Cnt As Double, r As Double, S_Ratio As Double, D_Ratio As Double, SD_Ratio As Double
    ''' <summary>
    ''' Flag_2 marks a candidate rejected only on length, coil count or the ratio test. Check_flag =
    ''' 1 means at least one failure was found and turns lblstrengthcheck False. Temp_UTS is the
    ''' wire-table column holding tensile strength; 0 means txtMaterialStrength is used instead.
    ''' </summary>
    Dim Flag_2 As Short, Check_flag As Short, Temp_UTS As Short
    Dim Str1 As String
    Dim FailureNumber As Integer
    ''' <summary>
    ''' Failure codes are appended as digits followed by "##", so failures 3 and 6 give "3##6##".
    ''' The same code can appear more than once.
    ''' </summary>
    Dim FailureString As String
    Dim dbObj As SEERDataBaseClass
    Dim RegionalObj As SEERReginalSetttingsClass
    ''' <summary>
    ''' Copy of the current call's inputs. GetOutputsAll reads it for the buckling check, since that
    ''' function receives only the calculation index and two values.
    ''' </summary>
    Dim BuckleInputs As clsCompSpringC.Struct_CompSpgInputs

    ''' <summary>
    ''' LOADING 1 selects the routines ending in _S, and LOADING 2 those ending in _F, which add the
    ''' fatigue stress range. DESIGN_CRITERIA 1 searches for a wire. Criterion 2 takes wire, coils,
    ''' free length and both forces. Criterion 3 takes wire, coils, free length and assembly
    ''' lengths, and derives the forces from them. Any other combination, or a missing connection,
    ''' returns the default structure.
    ''' </summary>
    Public Function A_CALCULATE(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        ' Any runtime error jumps to L0, so the connection is still closed and the result is
        ' whatever had been assigned so far, usually the default structure.
        On Error GoTo L0

        ' Must come first: every routine reads module fields, and clearing after SetVar would wipe
        ' its limits and the starting index.
        CLEAR_ALL_VAR()
        BuckleInputs = Inputs

        dbObj = New SEERDataBaseClass("DTSEERV19")
        RegionalObj = New SEERReginalSetttingsClass("DTSEERV19")
        ' The connection depends on stdChoosen, the same value that picks the wire tables and
        ' stress factors in each routine.
        rado = dbObj.OpenConnection(Inputs.stdChoosen)

        If IsNothing(rado) = False Then
            ' Loads the limits and the first spring index before any routine runs. The search
            ' routines call it again to restart SI.
            SetVar(Inputs)
            If Inputs.LOADING = 1 Then
                If Inputs.DESIGN_CRITERIA = 1 Then
                    If Inputs.DESIGN_METHOD = 1 Then
                        ' Design methods 1 and 2 both go to this routine, which reads
                        ' DESIGN_METHOD itself to choose between the ratio test and the
                        ' diameter-bound test.
                        A_CALCULATE = prepCompSpringAdvanced_D1_M1_S(Inputs)
                    ElseIf Inputs.DESIGN_METHOD = 2 Then
                        A_CALCULATE = prepCompSpringAdvanced_D1_M1_S(Inputs)
                    ElseIf Inputs.DESIGN_METHOD = 3 Then
                        ' Method 3 takes the coil diameter from the inputs instead of searching
                        ' over the spring index.
                        A_CALCULATE = prepCompSpringAdvanced_D1_M2_S(Inputs)
                    End If
                ElseIf Inputs.DESIGN_CRITERIA = 2 Then
                    A_CALCULATE = prepCompSpringAdvanced_D2_S(Inputs)
                ElseIf Inputs.DESIGN_CRITERIA = 3 Then
                    A_CALCULATE = prepCompSpringAdvanced_D3_S(Inputs)
                End If
            ElseIf Inputs.LOADING = 2 Then
                If Inputs.DESIGN_CRITERIA = 1 Then
                    If Inputs.DESIGN_METHOD = 1 Then
                        A_CALCULATE = prepCompSpringAdvanced_D1_M1_F(Inputs)
                    ElseIf Inputs.DESIGN_METHOD = 2 Then
                        A_CALCULATE = prepCompSpringAdvanced_D1_M1_F(Inputs)
                    ElseIf Inputs.DESIGN_METHOD = 3 Then
                        A_CALCULATE = prepCompSpringAdvanced_D1_M2_F(Inputs)
                    End If
                ElseIf Inputs.DESIGN_CRITERIA = 2 Then
                    A_CALCULATE = prepCompSpringAdvanced_D2_F(Inputs)
                ElseIf Inputs.DESIGN_CRITERIA = 3 Then
                    A_CALCULATE = prepCompSpringAdvanced_D3_F(Inputs)
                End If
            End If
        End If

L0:
        ' Reached both after normal completion and after any error. Closing only an open
        ' connection avoids an error on a connection that never opened.
        If rado IsNot Nothing AndAlso rado.State = ConnectionState.Open Then rado.Close()
        RegionalObj = Nothing
        dbObj = Nothing
    End Function

    ''' <summary>
    ''' Fatigue version of the wire search. For each wire row and each spring index it derives the
    ''' mean and maximum corrected stresses, the allowed stress range, the active coils and the
    ''' solid length. It stops at the first index the chosen design method accepts, then appends
    ''' failure codes for the values left in the fields and reports them with CalIndex 1.
    ''' </summary>
    Private Function prepCompSpringAdvanced_D1_M1_F(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        ' An error skips the reporting and returns the default structure.
        On Error GoTo L5

        'prepare basic data
        Fmin = Inputs.txtminimumforce
        FMax = Inputs.txtmaximumforce
        G = Inputs.txtmodulus
        fs = Inputs.cbosafety

        ' solving St
        If Inputs.cboAssemblyInput = 0 Then
            St = Inputs.txtcompression_1
            FullLength = Inputs.txtfulllength_1
            ' Deflections follow from the stroke by proportion: DFmin/Fmin = St/(FMax − Fmin).
            ' With Fmin 100, FMax 300 and St 20, DFmin = 10 and DFmax = 30, so a full length of 50
            ' gives free length 80 and preload length 70. Equal forces divide by zero and give an
            ' infinite deflection, which GetOutputsAll reports as 0.
            DFmin = Fmin * St / (FMax - Fmin)
            DFmax = DFmin + St
            lFL = Inputs.txtfulllength_1 + DFmax
            PreLength = Inputs.txtfulllength_1 + St
        ElseIf Inputs.cboAssemblyInput = 1 Then
            St = Inputs.txtcompression_1
            ' Here the preload length is given. Free length = preload length + DFmin and full
            ' length = preload length − St, so a preload length of 70 with the forces above gives
            ' 80 and 50.
            PreLength = Inputs.txtprelength_1
            DFmin = Fmin * St / (FMax - Fmin)
            DFmax = DFmin + St
            lFL = Inputs.txtprelength_1 + DFmin
            FullLength = Inputs.txtprelength_1 - St
        ElseIf Inputs.cboAssemblyInput = 2 Then
            FullLength = Inputs.txtfulllength_1
            PreLength = Inputs.txtprelength_1
            ' Both lengths are given, so the stroke is their difference, e.g. 70 − 50 = 20.
            St = Inputs.txtprelength_1 - Inputs.txtfulllength_1
            DFmin = Fmin * St / (FMax - Fmin)
            DFmax = DFmin + St
            lFL = Inputs.txtfulllength_1 + DFmax
        End If

        ' Picks the wire-table query and sets Temp_UTS, the strength column. Fill_ANSI_Dia and
        ' Fill_Din_Dia set Temp_UTS as a side effect before returning the query.
        If Inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 2 Then '' The Selected Standard is user defined
            ' Material 0 reads the user wire list and takes the strength from txtMaterialStrength.
            ' Any other number selects rows between startDia and endDia and uses that number as
            ' the strength column. The diameters are converted from the local decimal format
            ' before being put into the query text.
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Str1 = Fill_Din_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 4 Then
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        End If

        ' start iteration using request
        nd = Inputs.endDia

        ' The shared command and adapter are reused. Fill adds the table to DataSet1, which
        ' CLEAR_ALL_VAR emptied at the start of the call.
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        'Searching starts with lwd<=inputs.start Dia to < end dia
        Do While W_Cnt <= nd
            ' W_Cnt counts passes over the whole row list, so the rows are walked again until
            ' W_Cnt exceeds nd; endDia 5 allows up to six passes. An empty result, or a null
            ' diameter or strength in the first row, leaves with the default structure before any
            ' calculation.
            If (DataSet1.Tables(0).Rows.Count() = 0) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                Exit Function
            End If
            ' Rows are taken in the order the query returns them; column 0 is the wire diameter.
            For RowIndex As Integer = 0 To DataSet1.Tables(0).Rows.Count - 1
                lwd = DataSet1.Tables(0).Rows(RowIndex)(0)

                ' for coiled after harden use only wire diameter >=8mm
                If Inputs.cbocoilprocess_1 = 1 Then
                    ' Skips to the next row rather than ending the search. SetVar sets
                    ' MinimumWireDia to 8 in each branch that sets it.
                    If lwd < MinimumWireDia Then GoTo L2
                End If

                If Temp_UTS = 0 Then
                    ' Material 0 uses the user strength. Otherwise the strength comes from the
                    ' row's Temp_UTS column, so each wire diameter can carry its own strength.
                    Uts = Inputs.txtMaterialStrength
                Else
                    Uts = DataSet1.Tables(0).Rows(RowIndex)(Temp_UTS)
                End If
                ' solving Pst
                'straight slot
                If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then '' The Selected Standard is ANSI)
                    ' Permissible shear stress and SSE by standard. With Uts 1600 and fs 1.2, the
                    ' ANSI branch gives Pst = 666.7 and SSE = 336, and the DIN branch gives Pst =
                    ' 600. When stdChoosen is none of 1 to 4, Pst and SSE keep the previous row's
                    ' values.
                    Pst = 0.5 * Uts / fs
                    SSE = 0.21 * Uts
                ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
                    Pst = 0.45 * Uts / fs
                    SSE = 0.21 * Uts
                    If Inputs.cbocoilprocess_1 = 1 Then
                        ' For DIN with cbocoilprocess_1 = 1, a wire whose Pst exceeds 600 is
                        ' skipped. The reporting block checks the same limit as failure 5.
                        If Pst > 600 Then GoTo L2
                    End If
                ElseIf Inputs.stdChoosen = 4 Then
                    'shot peening
                    If Inputs.cbocoilprocess_1 = 1 Then
                        ' For stdChoosen 4, half the strength is scaled by 0.67 or 0.8, depending
                        ' on cbocoilprocess_1, before dividing by the safety factor. Uts 1600 and
                        ' fs 1.2 give 446.7 or 533.3.
                        Pst = (0.67 * (0.5 * Uts)) / fs
                        SSE = 0.21 * Uts
                    Else
                        Pst = (0.8 * (0.5 * Uts)) / fs
                        SSE = 0.21 * Uts
                    End If
                End If

                ' Spring index search. SI starts at the value SetVar gave it and rises in steps of
                ' 0.1 up to SI_Var. Each later wire diameter picks up the index where the previous
                ' one left it; after a row that ran past SI_Var, SetVar gives the starting value
                ' again, so the next wire is searched too. For reference, the
                ' Wahl factor computed in this loop is (4C − 1)/(4C − 4) + 0.615/C. For C = 4 that
                ' is 1.25 + 0.154 = 1.404, and for C = 8 it is 1.107 + 0.077 = 1.184. C = 1 would
                ' divide by zero, but SI only rises from its starting value of 3 or 4 here.
                If SI > SI_Var Then SetVar(Inputs)
                Do While SI <= SI_Var
                    ' calculate permissible maximum torsional stress and wahls factor
                    WF = (((4 * SI) - 1) / (4 * SI - 4)) + (0.615 / SI)
                    ' Mean diameter for this index: index 6 on a wire of 3 gives 18.
                    lsd = SI * lwd
                    ' buckling ratio
                    Bukl = RegionalObj.FormatNumber((lFL / lsd), "0.0")

                    ' Mean force and its Wahl-corrected shear stress, 8·F·D·WF/(π·d³). With Fmin
                    ' 100, FMax 300, wire 3 and index 6 (WF ≈ 1.2525, mean diameter 18), MF = 200
                    ' and MTS ≈ 425.3.
                    MF = (FMax + Fmin) / 2
                    MTS = WF * ((8 * MF * lsd) / (PI * (lwd ^ 3)))
                    ' TSA is computed only when its denominator is positive. Otherwise the code
                    ' jumps to L3, and the ratio tests run with the Pitch, LN and SDL left by the
                    ' previous index.
                    If WF * (Pst - SSE / 2) > 0 Then
                        TSA = (SSE / 2) * (Pst - MTS) / (WF * (Pst - (SSE / 2)))
                    Else
                        GoTo L3
                    End If

                    ' SMN_cal scales Pst by DFmin/DFmax, so 10/30 gives Pst/3. The larger of
                    ' SMN_cal and TSA is subtracted from Pst, so S_Range is the smaller of the two
                    ' candidate ranges.
                    SMN_cal = ((DFmin) / DFmax) * Pst
                    If SMN_cal > TSA Then
                        S_Range = Pst - SMN_cal
                    Else
                        S_Range = Pst - TSA
                    End If
                    ' Corrected stress at FMax. In the example, 8·300·18/(π·27) ≈ 509.3, and times
                    ' 1.2525 that is ≈ 637.9, below the ANSI Pst of 666.7.
                    Fmax_cal = WF * ((8 * FMax * lsd) / (PI * (lwd ^ 3)))
                    'Calculate active coil
                    LN = (G * (lwd ^ 4) * DFmax) / (8 * (lsd ^ 3) * FMax)
                    LN = RegionalObj.FormatNumber(LN, "0.0")
                    LN = LN + 2
                    ' getSDL reads lwd, SI and LN from the fields, so it must run after LN
                    ' includes the end coils. For the example it gives SDL 55.03.
                    Call getSDL()

                    ' The static check (cboFatigue_1 = 0) compares Pst with Fmax_cal; the fatigue
                    ' check compares S_Range with it. A failing index abandons the whole wire row
                    ' instead of trying a larger index. On the last wire (lwd = nd) the search
                    ' stops and reports.
                    If Inputs.cboFatigue_1 = 0 Then
                        If Pst < Fmax_cal Then
                            If lwd = nd Then GoTo L11
                            GoTo L2
                        End If
                    ElseIf Inputs.cboFatigue_1 = 1 Then
                        If S_Range < Fmax_cal Then
                            If lwd = nd Then GoTo L11
                            GoTo L2
                        End If
                    End If

                    ' Pitch spreads the free length, less one wire, over the active coils: (80 −
                    ' 3)/13.7 ≈ 5.62. With zero active coils, Pitch keeps its previous value.
                    If (LN - 2) <> 0 Then
                        Pitch = (lFL - lwd) / (LN - 2)
                    End If
                    ' A pitch under 0.3 of the mean diameter (5.4 for diameter 18) moves on to the
                    ' next index.
                    If Pitch < (0.3 * lsd) Then GoTo L4
L3:
                    r = Pitch / lsd
                    ' Method 1: SD_Ratio divides the relative gap (Pitch − lwd)/Pitch by
                    ' Pitch/lsd; in the example that is 0.47/0.31 ≈ 1.50. A solid length above the
                    ' full length (55.03 > 50 in the example) tries a larger index. Below it, with
                    ' enough active coils, a ratio outside 0.95–1.05 ends the search. A ratio
                    ' inside that range sets Flag_2 and continues.
                    If Inputs.DESIGN_METHOD = 1 Then
                        S_Ratio = RegionalObj.FormatNumber((Pitch - lwd) / Pitch, "0.00")
                        D_Ratio = RegionalObj.FormatNumber((Pitch / lsd), "0.00")
                        SD_Ratio = S_Ratio / D_Ratio
                        If SDL > FullLength Then
                            GoTo L4
                        ElseIf SDL < FullLength And (LN - 2 >= LN_Var) Then
                            If (SD_Ratio > 0.95 And SD_Ratio < 1.05) = False Then
                                GoTo L11
                            Else
                                Flag_2 = 1
                                GoTo L4
                            End If
                        End If
                    End If
                    ' Method 2 bounds the coil diameter. With optspringdia_1_1 the mean diameter
                    ' must be at least txtmindia + lwd; with optspringdia_1_2 it must be at most
                    ' txtmaxdia − lwd. A pitch outside 0.3–0.6 of the mean diameter ends the index
                    ' loop for this wire. Within bounds, excess solid length or too few coils sets
                    ' Flag_2 and continues; otherwise the search ends.
                    If Inputs.DESIGN_METHOD = 2 Then
                        If Inputs.optspringdia_1_1 Then
                            If Pitch >= 0.3 * lsd And Pitch <= 0.6 * lsd Then
                                If lsd >= Inputs.txtmindia + lwd Then
                                    If SDL > FullLength Or (LN - 2 < LN_Var) Then
                                        Flag_2 = 1
                                        GoTo L4
                                    Else
                                        GoTo L11
                                    End If
                                ElseIf lsd < Inputs.txtmindia + lwd Then
                                    GoTo L4
                                End If
                            Else
                                Exit Do
                            End If
                        ElseIf Inputs.optspringdia_1_2 Then
                            If Pitch >= 0.3 * lsd And Pitch <= 0.6 * lsd Then
                                If lsd <= Inputs.txtmaxdia - lwd Then
                                    If SDL > FullLength Or (LN - 2 < LN_Var) Then
                                        Flag_2 = 1
                                        GoTo L4
                                    Else
                                        GoTo L11
                                    End If
                                ElseIf lsd > Inputs.txtmaxdia - lwd Then
                                    GoTo L4
                                End If
                            Else
                                Exit Do
                            End If
                        End If
                    End If
L4:
                    SI = SI + 0.1

                Loop
                ' Runs after the index loop for a wire. If some index was flagged on length or
                ' coils and the last pitch ratio r exceeds 0.6, the search stops with this wire's
                ' last values.
                If Flag_2 = 1 And r > 0.6 Then GoTo L11
L2:
            Next RowIndex
            ' One full pass over every row has been completed.
            W_Cnt = W_Cnt + 1

        Loop

L11:
        ' Reporting uses whatever the fields hold when the loops stopped: the accepted index, the
        ' last index tried on the last wire, or the last row of the final pass. Each condition
        ' appends its own code, so several codes can be reported together.
        If Inputs.cboFatigue_1 = 0 Then
            If Pst < Fmax_cal Then
                Check_flag = 1
                FailureNumber = 1
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            ' W_Cnt reaches nd when the search ran through its passes without stopping, or stopped
            ' only in the last pass, so code 2 marks a search that ran out.
            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If SDL > FullLength Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            ' LN − 2 is the active coil count. With LN_Var 2, a spring of 1.9 active coils is
            ' flagged.
            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            ' Code 5 repeats the DIN limit from the row loop. It is raised only when the stress
            ' check passed and the search did not run out.
            If (Pst > Fmax_cal) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If Pst > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"

                        End If
                    End If
                End If
            End If

        ElseIf Inputs.cboFatigue_1 = 1 Then
            ' The fatigue branch uses code 9 for a stress range below Fmax_cal, in place of code
            ' 1. The other codes match the static branch, with S_Range taking Pst's place in the
            ' code-5 test.
            If S_Range < Fmax_cal Then
                Check_flag = 1
                FailureNumber = 9
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If SDL > FullLength Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If (S_Range > Fmax_cal) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If S_Range > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"

                        End If
                    End If
                End If
            End If
        End If


        ' These checks are common to both branches and compare with SetVar's limits: outer
        ' diameter lsd + lwd against OD_Var, free length against UL_Var and the final index
        ' against SI_Var. With the ANSI limits, mean diameter 18 on wire 3 gives 21, far inside
        ' 340.
        If (lsd + lwd) > OD_Var Then
            Check_flag = 1
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If lFL > UL_Var Then
            Check_flag = 1
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        ' SI is left above SI_Var when the last wire's index loop ran past its end.
        If SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts
        bOuputs.FailureString = FailureString
        'getting O/Ps
        bOuputs = GetOutputsAll(CalIndex:=1, gCheck_flag:=Check_flag, gBukl:=Bukl)

        prepCompSpringAdvanced_D1_M1_F = bOuputs
L5:
    End Function
    ''' <summary>
    ''' Static-load version of the wire search. The only stress test compares Ast, the corrected
    ''' shear stress at FMax, with Pst; no fatigue range is computed. Results go out with CalIndex
    ''' 2.
    ''' </summary>
    Private Function prepCompSpringAdvanced_D1_M1_S(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        On Error GoTo L3

        'prepare basic data
        Fmin = Inputs.txtminimumforce
        FMax = Inputs.txtmaximumforce
        G = Inputs.txtmodulus
        St = Inputs.txtcompression_1
        fs = Inputs.cbosafety


        ' Every assembly branch below overwrites these first deflections. They stand only when
        ' cboAssemblyInput is not 0, 1 or 2, and then the lengths stay 0.
        DFmin = (Fmin * St) / (FMax - Fmin)
        DFmax = DFmin + St
        If Inputs.cboAssemblyInput = 0 Then
            St = Inputs.txtcompression_1
            FullLength = Inputs.txtfulllength_1
            DFmin = Fmin * St / (FMax - Fmin)
            DFmax = DFmin + St
            lFL = Inputs.txtfulllength_1 + DFmax
            PreLength = Inputs.txtfulllength_1 + St
        ElseIf Inputs.cboAssemblyInput = 1 Then
            St = Inputs.txtcompression_1
            PreLength = Inputs.txtprelength_1
            DFmin = Fmin * St / (FMax - Fmin)
            DFmax = DFmin + St
            lFL = Inputs.txtprelength_1 + DFmin
            FullLength = Inputs.txtprelength_1 - St
        ElseIf Inputs.cboAssemblyInput = 2 Then
            FullLength = Inputs.txtfulllength_1
            PreLength = Inputs.txtprelength_1
            St = Inputs.txtprelength_1 - Inputs.txtfulllength_1
            DFmin = Fmin * St / (FMax - Fmin)
            DFmax = DFmin + St
            lFL = Inputs.txtfulllength_1 + DFmax
        End If
        If Inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 2 Then '' The Selected Standard is user defined
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Str1 = Fill_Din_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 4 Then
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        End If

        ' start iteration using request

        nd = Inputs.endDia


        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        'Searching starts with lwd<=inputs.start Dia to < end dia
        Do While W_Cnt <= nd
            ' Same guard and pass structure as the fatigue search: an empty table or a null first
            ' row returns the default structure.
            If (DataSet1.Tables(0).Rows.Count() = 0) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                Exit Function
            End If
            For RowIndex As Integer = 0 To DataSet1.Tables(0).Rows.Count - 1
                lwd = DataSet1.Tables(0).Rows(RowIndex)(0)

                ' for coiled after harden use only wire diameter >=8mm
                If Inputs.cbocoilprocess_1 = 1 Then
                    If lwd < MinimumWireDia Then GoTo L1
                End If

                If Temp_UTS = 0 Then
                    Uts = Inputs.txtMaterialStrength
                Else
                    Uts = DataSet1.Tables(0).Rows(RowIndex)(Temp_UTS)
                End If
                ' solving Pst
                'straight slot
                If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then '' The Selected Standard is ANSI)
                    ' Same stress rules as the fatigue search, but only Pst is set.
                    Pst = 0.5 * Uts / fs

                ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
                    Pst = 0.45 * Uts / fs
                    If Inputs.cbocoilprocess_1 = 1 Then
                        If Pst > 600 Then GoTo L1
                    End If
                ElseIf Inputs.stdChoosen = 4 Then
                    'shot peening
                    If Inputs.cbocoilprocess_1 = 1 Then
                        Pst = (0.67 * (0.5 * Uts)) / fs

                    Else
                        Pst = (0.8 * (0.5 * Uts)) / fs

                    End If
                End If


                ' A row whose index loop ran past SI_Var leaves the next one the starting index.
                If SI > SI_Var Then SetVar(Inputs)
                Do While SI <= SI_Var
                    ' calculate permissible maximum torsional stress and wahls factor
                    WF = (((4 * SI) - 1) / (4 * SI - 4)) + (0.615 / SI)
                    lsd = SI * lwd
                    ' buckling ratio
                    Bukl = RegionalObj.FormatNumber((lFL / lsd), "0.0")
                    ' Ast = 8·C·F·WF/(π·d²), the same stress as 8·F·D·WF/(π·d³) because D = C·d.
                    ' Wire 3, index 6 and FMax 300 give 14400 × 1.2525 / 28.27 ≈ 637.9.
                    Ast = (8 * SI * FMax * WF) / (PI * (lwd ^ 2))

                    'Calculate active coil
                    LN = (G * (lwd ^ 4) * DFmax) / (8 * (lsd ^ 3) * FMax)
                    LN = RegionalObj.FormatNumber(LN, "0.0")
                    LN = LN + 2
                    Call getSDL()
                    ' calculate no of coil
                    If (Pst <= Ast) Or (LN < LN_Var) Then

                        If lwd = nd Then GoTo L2
                        Exit Do
                    End If

                    If LN - 2 <> 0 Then
                        Pitch = (lFL - lwd) / (LN - 2)

                    End If
                    ' Too small a pitch tries a larger index, which lowers the coil count and so
                    ' raises the pitch. r is kept for the test after the loop.
                    If Pitch < (0.3 * lsd) Then
                        GoTo L4
                    Else
                        r = Pitch / lsd
                    End If

                    ' Method 1 test as in the fatigue search: a solid length above the full length
                    ' tries the next index. Otherwise, a ratio outside 0.95–1.05 ends the search.
                    If Inputs.DESIGN_METHOD = 1 Then
                        S_Ratio = RegionalObj.FormatNumber((Pitch - lwd) / Pitch, "0.00")
                        D_Ratio = RegionalObj.FormatNumber((Pitch / lsd), "0.00")
                        SD_Ratio = S_Ratio / D_Ratio
                        If SDL > FullLength Then
                            GoTo L4
                        ElseIf SDL < FullLength And (LN - 2 >= LN_Var) Then
                            If (SD_Ratio > 0.95 And SD_Ratio < 1.05) = False Then
                                GoTo L2
                            Else
                                Flag_2 = 1
                                GoTo L4
                            End If
                        End If

                    End If

                    ' Here method 2 checks the diameter bound before the pitch window. A diameter
                    ' outside the bound goes to the next index. Inside it, a pitch outside 0.3–0.6
                    ' of the mean diameter ends the index loop for this wire.
                    If Inputs.DESIGN_METHOD = 2 Then
                        If Inputs.optspringdia_1_1 Then
                            If lsd >= (Inputs.txtmindia + lwd) Then
                                If Pitch >= (0.3 * lsd) And Pitch <= (0.6 * lsd) Then
                                    If SDL > FullLength Or (LN - 2 < LN_Var) Then
                                        Flag_2 = 1
                                        GoTo L4
                                    Else
                                        GoTo L2
                                    End If
                                Else
                                    Exit Do
                                End If
                            ElseIf lsd < (Inputs.txtmindia + lwd) Then
                                GoTo L4
                            End If
                        ElseIf Inputs.optspringdia_1_2 Then

                            If lsd <= (Inputs.txtmaxdia - lwd) Then
                                If Pitch >= (0.3 * lsd) And Pitch <= (0.6 * lsd) Then
                                    If SDL > FullLength Or (LN - 2 < LN_Var) Then
                                        Flag_2 = 1
                                        GoTo L4
                                    Else
                                        GoTo L2
                                    End If
                                Else
                                    Exit Do
                                End If
                            ElseIf lsd > (Inputs.txtmaxdia - lwd) Then
                                GoTo L4
                            End If

                        End If
                    End If
L4:
                    SI = SI + 0.1


                Loop
                ' Same post-loop stop as in the fatigue search.
                If Flag_2 = 1 And r > 0.6 Then GoTo L2
L1:
            Next RowIndex
            W_Cnt = W_Cnt + 1
        Loop

L2:
        ' Reporting as in the fatigue search, with Ast in place of Fmax_cal. Code 1 needs Pst
        ' strictly below Ast, so an index stopped at Pst = Ast is reported without it.
        If Pst < Ast Then
            Check_flag = 1
            FailureNumber = 1
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If

        If W_Cnt >= nd Then
            Check_flag = 1
            FailureNumber = 2
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If SDL > FullLength Then
            Check_flag = 1
            FailureNumber = 3
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If LN - 2 < LN_Var Then
            Check_flag = 1
            FailureNumber = 4
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If (Pst > Ast) And (W_Cnt < nd) Then
            If Inputs.cbocoilprocess_1 = 1 Then
                If Inputs.stdChoosen = 3 Then
                    If Pst > 600 Then
                        Check_flag = 1
                        FailureNumber = 5
                        FailureString = FailureString + CStr(FailureNumber) + "##"

                    End If
                End If
            End If
        End If
        If (lsd + lwd) > OD_Var Then
            Check_flag = 1
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If lFL > UL_Var Then
            Check_flag = 1
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        'getting o/p str
        Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts
        bOuputs.FailureString = FailureString
        'getting O/Ps
        bOuputs = GetOutputsAll(CalIndex:=2, gCheck_flag:=Check_flag, gBukl:=Bukl)

        prepCompSpringAdvanced_D1_M1_S = bOuputs
L3:
    End Function
    ''' <summary>
    ''' Static search for a given coil diameter. The mean diameter comes from the entered outer,
    ''' mean or inner diameter, so each wire row fixes the index SI = lsd/lwd. The first wire that
    ''' passes the stress test goes to D1_M2_A2_Deflection, which solves the stroke and lengths.
    ''' Results go out with CalIndex 4.
    ''' </summary>
    Private Function prepCompSpringAdvanced_D1_M2_S(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        On Error GoTo L4

        'prepare basic data
        Fmin = Inputs.txtminimumforce
        FMax = Inputs.txtmaximumforce
        G = Inputs.txtmodulus
        fs = Inputs.cbosafety


        If Inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 2 Then '' The Selected Standard is user defined
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Str1 = Fill_Din_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 4 Then
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        End If
        ' start iteration using request

        nd = Inputs.endDia

        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        'Searching starts with lwd<=inputs.start Dia to < end dia
        Do While W_Cnt <= nd
            If (DataSet1.Tables(0).Rows.Count() = 0) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                Exit Function
            End If
            For RowIndex As Integer = 0 To DataSet1.Tables(0).Rows.Count - 1
                lwd = DataSet1.Tables(0).Rows(RowIndex)(0)

                ' for coiled after harden use only wire diameter >=8mm
                If Inputs.cbocoilprocess_1 = 1 Then
                    If lwd < MinimumWireDia Then GoTo L1
                End If


                If Temp_UTS = 0 Then
                    Uts = Inputs.txtMaterialStrength
                Else
                    Uts = DataSet1.Tables(0).Rows(RowIndex)(Temp_UTS)
                End If
                ' solving Pst
                'straight slot
                If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then '' The Selected Standard is ANSI)
                    Pst = 0.5 * Uts / fs

                ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
                    Pst = 0.45 * Uts / fs
                    If Inputs.cbocoilprocess_1 = 1 Then
                        If Pst > 600 Then GoTo L1
                    End If
                ElseIf Inputs.stdChoosen = 4 Then
                    'shot peening
                    If Inputs.cbocoilprocess_1 = 1 Then
                        Pst = (0.67 * (0.5 * Uts)) / fs

                    Else
                        Pst = (0.8 * (0.5 * Uts)) / fs

                    End If
                End If

                ' optspringdia 1 takes the outer diameter, 2 the mean and 3 the inner. An outer
                ' diameter of 21 on wire 3 gives 18 and SI 6. A wire thicker than the entered
                ' outer diameter gives a negative lsd, reported below as code 10.
                If Inputs.optspringdia = 1 Then
                    lsd = Inputs.txtod - lwd
                ElseIf Inputs.optspringdia = 2 Then
                    lsd = Inputs.txtmd
                ElseIf Inputs.optspringdia = 3 Then
                    lsd = Inputs.txtid + lwd
                End If

                SI = lsd / lwd
                ' calculate permissible maximum torsional stress and wahls factor
                WF = (((4 * SI) - 1) / (4 * SI - 4)) + (0.615 / SI)
                ' Ast at FMax for this fixed index.
                Ast = (8 * SI * FMax * WF) / (PI * (lwd ^ 2))

                ' Accepts the first wire, in row order, whose Pst exceeds Ast, whose diameter is
                ' at least 1.9 and whose index is below SI_Var. Because lsd is fixed by the
                ' inputs, a thicker wire lowers SI, which lowers Ast. The last wire stops the
                ' search without the deflection step.
                If Pst > Ast And lwd >= 1.9 And SI < SI_Var Then GoTo L11
                If lwd = nd Then GoTo L2
L1:
            Next RowIndex
            W_Cnt = W_Cnt + 1
        Loop
L11:

        ' Steps the stroke and sets St, the lengths, LN, Pitch and SDL in the module fields; this
        ' routine uses only those field changes.
        D1_M2_A2_Deflection(Inputs)

        ' The buckling ratio needs the free length solved by the stroke search, so it comes after
        ' that search.
        Bukl = RegionalObj.FormatNumber((lFL / lsd), "0.0")

L2:

        ' Codes 10 to 12 report a negative mean, inner or outer diameter, which an entered
        ' diameter smaller than the wire can produce.
        If lsd < 0 Then
            Check_flag = 1
            FailureNumber = 10
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If (lsd - lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 11
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If (lsd + lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 12
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If Pst < Ast Then
            Check_flag = 1
            FailureNumber = 1
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If

        If W_Cnt >= nd Then
            Check_flag = 1
            FailureNumber = 2
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        ' Solid length is compared here with the entered full length, not with the FullLength
        ' field the stroke search may have set.
        If SDL > Inputs.txtfulllength_1 Then
            Check_flag = 1
            FailureNumber = 3
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If LN - 2 < LN_Var Then
            Check_flag = 1
            FailureNumber = 4
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If (Pst > Ast) And (W_Cnt < nd) Then
            If Inputs.cbocoilprocess_1 = 1 Then
                If Inputs.stdChoosen = 3 Then
                    If Pst > 600 Then
                        Check_flag = 1
                        FailureNumber = 5
                        FailureString = FailureString + CStr(FailureNumber) + "##"

                    End If
                End If
            End If
        End If
        If (lsd + lwd) > OD_Var Then
            Check_flag = 1
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If lFL > UL_Var Then
            Check_flag = 1
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts
        bOuputs.FailureString = FailureString
        'getting O/Ps
        bOuputs = GetOutputsAll(CalIndex:=4, gCheck_flag:=Check_flag, gBukl:=Bukl)

        prepCompSpringAdvanced_D1_M2_S = bOuputs
L4:
    End Function
    ''' <summary>
    ''' Static check of a given spring. Wire, active coils, free length and both forces come from
    ''' the inputs; the index comes from an entered diameter or an entered index. Nothing is
    ''' searched: each quantity is computed once and each failed check appends its code. Results go
    ''' out with CalIndex 6, and any error returns the default structure through the Try block.
    ''' </summary>
    Private Function prepCompSpringAdvanced_D2_S(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        Try
            'prepare basic data
            Fmin = Inputs.txtminimumforce
            FMax = Inputs.txtmaximumforce
            G = Inputs.txtmodulus
            fs = Inputs.cbosafety

            ' LN starts as the entered active coils. Two end coils are added before getSDL runs.
            lFL = Inputs.txtfreelength
            lwd = Inputs.cbowiredia
            LN = Inputs.txtcoils

            If Inputs.stdChoosen = 1 Then
                Str1 = Fill_ANSI_Dia(Inputs.txtmaterial)
            ElseIf Inputs.stdChoosen = 2 Then '' The Selected Standard is user defined
                If Inputs.txtmaterial = 0 Then
                    Temp_UTS = 0
                    Str1 = "select * from SpringWireDia_User"
                Else
                    Temp_UTS = Inputs.txtmaterial
                    Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
                End If
            ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
                Str1 = Fill_Din_Dia(Inputs.txtmaterial)
            ElseIf Inputs.stdChoosen = 4 Then
                If Inputs.txtmaterial = 0 Then
                    Temp_UTS = 0
                    Str1 = "select * from SpringWireDia_User"
                Else
                    Temp_UTS = Inputs.txtmaterial
                    Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
                End If
            End If


            ' start iteration using request


            SqlCommand.Connection = rado
            SqlCommand.CommandText = Str1
            DataAdapter1.SelectCommand = SqlCommand
            DataAdapter1.Fill(DataSet1)

            ' Guards for an empty table or a null first row return the default structure, as in
            ' the search routines.
            If (DataSet1.Tables(0).Rows.Count() = 0) Then
                Exit Function
            End If

            If IsDBNull(DataSet1.Tables(0).Rows(0)(0)) Then
                Exit Function
            End If

            If IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                Exit Function
            End If

            ' nd feeds only the code-2 check. W_Cnt is never raised here, so code 2 appears only
            ' when endDia is 0 or less.
            nd = Inputs.endDia

            ' The strength is that of the given wire's row of the table.
            If Temp_UTS = 0 Then
                Uts = Inputs.txtMaterialStrength
            Else
                Uts = WireRowStrength(DataSet1.Tables(0), Temp_UTS, lwd)
            End If


            If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then '' The Selected Standard is ANSI)
                Pst = 0.5 * Uts / fs

            ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
                Pst = 0.45 * Uts / fs
            ElseIf Inputs.stdChoosen = 4 Then
                'shot peening
                If Inputs.cbocoilprocess_1 = 1 Then
                    Pst = (0.67 * (0.5 * Uts)) / fs

                Else
                    Pst = (0.8 * (0.5 * Uts)) / fs

                End If
            End If

            ' optspringindex derives the index from an entered diameter; optspringindex_1 uses the
            ' entered index. If both are set the second wins. If neither is set, SI and lsd stay
            ' 0.
            If Inputs.optspringindex Then
                If Inputs.optspringdia = 1 Then
                    lsd = Inputs.txtod - lwd
                ElseIf Inputs.optspringdia = 2 Then
                    lsd = Inputs.txtmd
                ElseIf Inputs.optspringdia = 3 Then
                    lsd = Inputs.txtid + lwd
                End If

                SI = lsd / lwd
            End If

            If Inputs.optspringindex_1 Then
                SI = Inputs.txtspringIndex
                lsd = SI * lwd
            End If

            ' An index under 4 or above SI_Var appends code 8 here. An index above SI_Var appends
            ' it again at the end.
            If SI < 4 Or SI > SI_Var Then
                Check_flag = 1
                FailureNumber = 8
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            ' calculate permissible maximum torsional stress and wahls factor
            WF = (((4 * SI) - 1) / (4 * SI - 4)) + (0.615 / SI)

            ' Inverse of the coil formula, giving total deflection at FMax from the given active
            ' coils. With FMax 300, 13.7 coils, mean diameter 18, wire 3 and G 79000 it is about
            ' 29.97. For Fmin 100 that gives St ≈ 19.98 and DFmin ≈ 9.99.
            DFmax = (FMax * LN * 8 * lsd ^ 3) / ((lwd ^ 4) * G)
            St = DFmax * (FMax - Fmin) / FMax ' shared ST as DFmin
            DFmin = DFmax - St
            ' A preload deflection longer than the free length is code 13.
            If DFmin > lFL Then
                Check_flag = 1
                FailureNumber = 13
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            'buckling ratio
            Bukl = RegionalObj.FormatNumber((lFL / lsd), "0.0")

            Ast = (8 * SI * FMax * WF) / (PI * (lwd ^ 2))

            'Calculate active coil
            LN = LN + 2
            Call getSDL()

            ' Pitch over the active coils. With 0 coils, Pitch stays 0 from CLEAR_ALL_VAR, which
            ' fails the window check below as code 14 when lsd is positive.
            If (LN - 2) <> 0 Then
                Pitch = (lFL - lwd) / (LN - 2)
            End If

            ' Unlike the search routines, a pitch outside 0.3–0.6 of the mean diameter is reported
            ' as code 14 instead of trying another index.
            If (Pitch < (0.3 * lsd) Or Pitch > (0.6 * lsd)) Then
                Check_flag = 1
                FailureNumber = 14
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If lsd < 0 Then
                Check_flag = 1
                FailureNumber = 10
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If (lsd - lwd) < 0 Then
                Check_flag = 1
                FailureNumber = 11
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If (lsd + lwd) < 0 Then
                Check_flag = 1
                FailureNumber = 12
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            ' A negative stroke (code 15) comes from Fmin above FMax.
            If St < 0 Then
                Check_flag = 1
                FailureNumber = 15
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If Pst < Ast Then
                Check_flag = 1
                FailureNumber = 1
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If

            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            ' The length at full load is free length − DFmin − St, i.e. free length − DFmax. With
            ' 80 and 29.97, the solid length must stay within 50.03.
            If SDL > lFL - DFmin - St Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If

            If (Pst > Ast) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If Pst > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"

                        End If
                    End If
                End If
            End If
            If (lsd + lwd) > OD_Var Then
                Check_flag = 1
                FailureNumber = 6
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If lFL > UL_Var Then
                Check_flag = 1
                FailureNumber = 7
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If SI > SI_Var Then
                Check_flag = 1
                FailureNumber = 8
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts
            bOuputs.FailureString = FailureString
            'getting O/Ps
            bOuputs = GetOutputsAll(CalIndex:=6, gCheck_flag:=Check_flag, gBukl:=Bukl)

            Return bOuputs
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Static check of a given spring whose forces follow from its lengths. The assembly lengths
    ''' and the free length give the deflections, and the coil formula turns total deflection into
    ''' FMax. Results go out with CalIndex 8.
    ''' </summary>
    Private Function prepCompSpringAdvanced_D3_S(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        On Error GoTo L0

        'prepare basic data

        G = Inputs.txtmodulus
        fs = Inputs.cbosafety

        lFL = Inputs.txtfreelength
        lwd = Inputs.cbowiredia
        LN = Inputs.txtcoils

        If Inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 2 Then '' The Selected Standard is user defined
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Str1 = Fill_Din_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 4 Then
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        End If


        ' start iteration using request

        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        If (DataSet1.Tables(0).Rows.Count() = 0) Then
            Exit Function
        End If

        If IsDBNull(DataSet1.Tables(0).Rows(0)(0)) Then
            Exit Function
        End If

        If IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
            Exit Function
        End If

        nd = Inputs.endDia

        If Temp_UTS = 0 Then
            Uts = Inputs.txtMaterialStrength
        Else
            Uts = WireRowStrength(DataSet1.Tables(0), Temp_UTS, lwd)
        End If


        If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then '' The Selected Standard is ANSI)
            Pst = 0.5 * Uts / fs

        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Pst = 0.45 * Uts / fs
        ElseIf Inputs.stdChoosen = 4 Then
            'shot peening
            If Inputs.cbocoilprocess_1 = 1 Then
                Pst = (0.67 * (0.5 * Uts)) / fs

            Else
                Pst = (0.8 * (0.5 * Uts)) / fs

            End If
        End If

        If Inputs.optspringindex Then
            If Inputs.optspringdia = 1 Then
                lsd = Inputs.txtod - lwd
            ElseIf Inputs.optspringdia = 2 Then
                lsd = Inputs.txtmd
            ElseIf Inputs.optspringdia = 3 Then
                lsd = Inputs.txtid + lwd
            End If

            SI = lsd / lwd
        End If

        If Inputs.optspringindex_1 Then
            SI = Inputs.txtspringIndex
            lsd = SI * lwd
        End If

        ' This routine appends code 13 for an index under 4 or above SI_Var, where the force-given
        ' routines use code 8. Code 8 still follows at the end for an index above SI_Var.
        If SI < 4 Or SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 13
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        ' Deflections from the free length. With free length 80, full length 50 and stroke 20,
        ' DFmin = 80 − 20 − 50 = 10, DFmax = 30 and the preload length is 70. A free length
        ' shorter than the preload length makes DFmin negative.
        If Inputs.cboAssemblyInput = 0 Then
            St = Inputs.txtcompression_1
            FullLength = Inputs.txtfulllength_1
            DFmin = lFL - St - Inputs.txtfulllength_1
            DFmax = DFmin + St
            PreLength = lFL - DFmin
        ElseIf Inputs.cboAssemblyInput = 1 Then
            St = Inputs.txtcompression_1
            PreLength = Inputs.txtprelength_1
            ' Preload length given. In the same example, DFmin = 80 − 70 = 10 and full length = 70
            ' − 20 = 50.
            DFmin = lFL - Inputs.txtprelength_1
            DFmax = DFmin + St
            FullLength = PreLength - St
        ElseIf Inputs.cboAssemblyInput = 2 Then
            PreLength = Inputs.txtprelength_1
            FullLength = Inputs.txtfulllength_1
            St = Inputs.txtprelength_1 - Inputs.txtfulllength_1
            DFmin = lFL - Inputs.txtprelength_1
            DFmax = DFmin + St
        End If


        ' calculate permissible maximum torsional stress and wahls factor
        WF = (((4 * SI) - 1) / (4 * SI - 4)) + (0.615 / SI)

        ' FMax = DFmax·d⁴·G/(8·n·D³). With the example values and 13.7 coils, DFmax 30 gives about
        ' 300. Fmin then follows by proportion: 10 × 300/(20 + 10) = 100.
        FMax = (DFmax * lwd ^ 4 * G) / (LN * 8 * (lsd ^ 3))

        Fmin = (DFmin * FMax) / (St + DFmin)

        'buckling ratio
        Bukl = RegionalObj.FormatNumber((lFL / lsd), "0.0")

        Ast = (8 * SI * FMax * WF) / (PI * (lwd ^ 2))

        'Calculate active coil
        LN = LN + 2
        Call getSDL()

        If (LN - 2) <> 0 Then
            Pitch = (lFL - lwd) / (LN - 2)
        End If

        If (Pitch < (0.3 * lsd) Or Pitch > (0.6 * lsd)) Then
            Check_flag = 1
            FailureNumber = 14
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If lsd < 0 Then
            Check_flag = 1
            FailureNumber = 10
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If (lsd - lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 11
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If (lsd + lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 12
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        ' A negative DFmin, from a free length shorter than the preload length, can give a
        ' negative Fmin, which is code 16.
        If Fmin < 0 Then
            Check_flag = 1
            FailureNumber = 16
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If Pst < Ast Then
            Check_flag = 1
            FailureNumber = 1
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If

        If W_Cnt >= nd Then
            Check_flag = 1
            FailureNumber = 2
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If SDL > FullLength Then
            Check_flag = 1
            FailureNumber = 3
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If LN - 2 < LN_Var Then
            Check_flag = 1
            FailureNumber = 4
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If

        If (Pst > Ast) And (W_Cnt < nd) Then
            If Inputs.cbocoilprocess_1 = 1 Then
                If Inputs.stdChoosen = 3 Then
                    If Pst > 600 Then
                        Check_flag = 1
                        FailureNumber = 5
                        FailureString = FailureString + CStr(FailureNumber) + "##"

                    End If
                End If
            End If
        End If
        If (lsd + lwd) > OD_Var Then
            Check_flag = 1
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If lFL > UL_Var Then
            Check_flag = 1
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts
        bOuputs.FailureString = FailureString
        'getting O/Ps
        bOuputs = GetOutputsAll(CalIndex:=8, gCheck_flag:=Check_flag, gBukl:=Bukl)

        prepCompSpringAdvanced_D3_S = bOuputs

L0:
    End Function
    ''' <summary>
    ''' Fatigue version of the given-diameter search, with the stroke search built in. For each wire
    ''' it checks the mean stress, then steps St from 0.1 in steps of 0.01, recomputing lengths,
    ''' stress range and coils until the deflection option is met. A stress failure at any stroke
    ''' moves on to the next wire. Results go out with CalIndex 3.
    ''' </summary>
    Private Function prepCompSpringAdvanced_D1_M2_F(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        On Error GoTo L4
        Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts

        'prepare basic data
        Fmin = Inputs.txtminimumforce
        FMax = Inputs.txtmaximumforce
        G = Inputs.txtmodulus
        fs = Inputs.cbosafety

        ' St is 5 until some wire reaches the stroke loop. If every row is skipped before that
        ' loop, 5 is the stroke that gets reported.
        St = 5
        If Inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 2 Then '' The Selected Standard is user defined
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Str1 = Fill_Din_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 4 Then
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        End If
        ' start iteration using request


        nd = Inputs.endDia


        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        'Searching starts with lwd<=inputs.start Dia to < end dia
        Do While W_Cnt <= nd
            If (DataSet1.Tables(0).Rows.Count() = 0) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                Exit Function
            End If
            For RowIndex As Integer = 0 To DataSet1.Tables(0).Rows.Count() - 1
                lwd = DataSet1.Tables(0).Rows(RowIndex)(0)

                ' for coiled after harden use only wire diameter >=8mm
                If Inputs.cbocoilprocess_1 = 1 Then
                    If lwd < MinimumWireDia Then GoTo L11111
                End If

                If Temp_UTS = 0 Then
                    Uts = Inputs.txtMaterialStrength
                Else
                    Uts = DataSet1.Tables(0).Rows(RowIndex)(Temp_UTS)
                End If
                ' solving Pst
                'straight slot
                If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then '' The Selected Standard is ANSI)
                    Pst = 0.5 * Uts / fs
                    SSE = 0.21 * Uts
                ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
                    Pst = 0.45 * Uts / fs
                    SSE = 0.21 * Uts
                    If Inputs.cbocoilprocess_1 = 1 Then
                        If Pst > 600 Then GoTo L11111
                    End If
                ElseIf Inputs.stdChoosen = 4 Then
                    'shot peening
                    If Inputs.cbocoilprocess_1 = 1 Then
                        Pst = (0.67 * (0.5 * Uts)) / fs
                        SSE = 0.21 * Uts
                    Else
                        Pst = (0.8 * (0.5 * Uts)) / fs
                        SSE = 0.21 * Uts
                    End If
                End If

                ' Mean diameter from the entered outer, mean or inner diameter. An optspringdia
                ' outside 1 to 3 keeps lsd from the previous row.
                If Inputs.optspringdia = 1 Then
                    lsd = Inputs.txtod - lwd
                ElseIf Inputs.optspringdia = 2 Then
                    lsd = Inputs.txtmd
                ElseIf Inputs.optspringdia = 3 Then
                    lsd = Inputs.txtid + lwd
                End If

                SI = lsd / lwd
                ' calculate permissible maximum torsional stress and wahls factor
                WF = (((4 * SI) - 1) / (4 * SI - 4)) + (0.615 / SI)


                MF = (FMax + Fmin) / 2
                MTS = WF * ((8 * MF * lsd) / (PI * (lwd ^ 3)))

                ' A mean stress above Pst, or a non-positive TSA denominator, skips to the next
                ' wire, or stops the search on the last wire.
                If Pst < MTS Then
                    If lwd = nd Then GoTo L1111
                    GoTo L11111
                Else
                    If WF * (Pst - SSE / 2) > 0 Then
                        TSA = (SSE / 2) * (Pst - MTS) / (WF * (Pst - (SSE / 2)))
                    Else
                        If lwd = nd Then GoTo L1111
                        GoTo L11111
                    End If
                End If

                ' Stroke search from 0.1, allowing about 9990 steps of 0.01 before St reaches 100.
                St = 0.1
                Do While St < 100
                    ' solving St
                    If Inputs.cboAssemblyInput = 0 Then
                        FullLength = Inputs.txtfulllength_1
                        DFmin = Fmin * St / (FMax - Fmin)
                        lFL = FullLength + St + DFmin
                        DFmax = DFmin + St
                        bOuputs.txtfulllength_1 = FullLength
                        bOuputs.txtfreelength = lFL
                        bOuputs.txtprelength_1 = lFL - DFmin
                        bOuputs.txtcompression_1 = St
                    ElseIf Inputs.cboAssemblyInput = 1 Then
                        PreLength = Inputs.txtprelength_1
                        DFmin = Fmin * St / (FMax - Fmin)
                        DFmax = DFmin + St
                        lFL = PreLength + DFmin
                        bOuputs.txtprelength_1 = PreLength
                        bOuputs.txtfreelength = lFL
                        bOuputs.txtcompression_1 = St
                        bOuputs.txtfulllength_1 = PreLength - St
                        FullLength = bOuputs.txtfulllength_1
                    End If


                    ' DFmin/DFmax reduces to Fmin/FMax, so SMN_cal equals Pst·Fmin/FMax at every
                    ' stroke.
                    SMN_cal = ((DFmin) / DFmax) * Pst
                    If SMN_cal > TSA Then
                        S_Range = Pst - SMN_cal
                    Else
                        S_Range = Pst - TSA
                    End If

                    Fmax_cal = WF * ((8 * FMax * lsd) / (PI * (lwd ^ 3)))
                    'Calculate active coil
                    LN = (G * (lwd ^ 4) * DFmax) / (8 * (lsd ^ 3) * FMax)
                    LN = RegionalObj.FormatNumber(LN, "0.0")
                    LN = LN + 2
                    ' None of the compared stresses depends on St, so a failure at one stroke
                    ' holds at every stroke. That is why the code moves straight to the next wire.
                    If Inputs.cboFatigue_1 = 0 Then
                        If Pst < Fmax_cal Then
                            If lwd = nd Then GoTo L1111
                            GoTo L11111
                        End If
                    ElseIf Inputs.cboFatigue_1 = 1 Then
                        If S_Range < Fmax_cal Then
                            If lwd = nd Then GoTo L1111
                            GoTo L11111
                        End If
                    End If

                    ' optdeflection_1: once St reaches txtmindfelction, the stroke keeps growing
                    ' while the active coils are under 5 or the pitch is at least 0.55 of the mean
                    ' diameter. The first stroke meeting neither condition ends the search.
                    ' optdeflection_2 applies the same test while St is under txtmaxdeflection,
                    ' and reaching that maximum also ends it. With neither option set, the loop
                    ' runs to St 100 and then takes the next wire.
                    If Inputs.optdeflection_1 Then
                        If St >= Inputs.txtmindfelction Then
                            Call getSDL()
                            If (LN - 2) <> 0 Then Pitch = (lFL - lwd) / (LN - 2)

                            If (LN - 2 < 5) Then
                                GoTo L111
                            ElseIf (LN - 2 >= 5 And Pitch >= (0.55 * lsd)) Then
                                GoTo L111
                            End If
                            Call getSDL()
                            GoTo L1111
                        End If
                    ElseIf Inputs.optdeflection_2 Then
                        If St < Inputs.txtmaxdeflection Then
                            Call getSDL()
                            If (LN - 2) <> 0 Then Pitch = (lFL - lwd) / (LN - 2)

                            If (LN - 2 < 5) Then
                                GoTo L111
                            ElseIf (LN - 2 >= 5 And Pitch >= (0.55 * lsd)) Then
                                GoTo L111
                            End If
                            Call getSDL()
                            GoTo L1111
                        Else
                            GoTo L1111
                        End If

                    End If
L111:
                    St = St + 0.01
                Loop
L11111:
            Next RowIndex
            W_Cnt = W_Cnt + 1

        Loop

L1111:

        ' Reporting mirrors the fixed-diameter static routine, using Fmax_cal for the static test,
        ' and S_Range with code 9 for the fatigue test.
        If lsd < 0 Then
            Check_flag = 1
            FailureNumber = 10
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If (lsd - lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 11
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If (lsd + lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 12
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If Inputs.cboFatigue_1 = 0 Then

            If Pst < Fmax_cal Then
                Check_flag = 1
                FailureNumber = 1
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If

            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If SDL > Inputs.txtfulllength_1 Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If

            If (Pst > Fmax_cal) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If Pst > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"

                        End If
                    End If
                End If
            End If
        ElseIf Inputs.cboFatigue_1 = 1 Then
            If S_Range < Fmax_cal Then
                Check_flag = 1
                FailureNumber = 9

                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If SDL > Inputs.txtfulllength_1 Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If

            If (S_Range > Fmax_cal) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If S_Range > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"

                        End If
                    End If
                End If
            End If
        End If

        If (lsd + lwd) > OD_Var Then
            Check_flag = 1
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If lFL > UL_Var Then
            Check_flag = 1
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        bOuputs.FailureString = FailureString
        'getting O/Ps
        bOuputs = GetOutputsAll(CalIndex:=3, gCheck_flag:=Check_flag, gBukl:=Bukl)

        prepCompSpringAdvanced_D1_M2_F = bOuputs

L4:
    End Function
    ''' <summary>
    ''' Fatigue check of a given spring with entered forces. It uses the same geometry and
    ''' deflection steps as the static version, plus the mean stress, stress range and Fmax_cal from
    ''' the fatigue search, each computed once. Results go out with CalIndex 5.
    ''' </summary>
    Private Function prepCompSpringAdvanced_D2_F(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        On Error GoTo L0

        'prepare basic data
        Fmin = Inputs.txtminimumforce
        FMax = Inputs.txtmaximumforce
        G = Inputs.txtmodulus
        fs = Inputs.cbosafety

        lFL = Inputs.txtfreelength
        lwd = Inputs.cbowiredia
        LN = Inputs.txtcoils

        If Inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 2 Then '' The Selected Standard is user defined
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Str1 = Fill_Din_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 4 Then
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        End If

        ' start iteration using request

        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        If (DataSet1.Tables(0).Rows.Count() = 0) Then
            Exit Function
        End If
        If IsDBNull(DataSet1.Tables(0).Rows(0)(0)) Then
            Exit Function
        End If

        If IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
            Exit Function
        End If

        nd = Inputs.endDia

        If Temp_UTS = 0 Then
            Uts = Inputs.txtMaterialStrength
        Else
            Uts = WireRowStrength(DataSet1.Tables(0), Temp_UTS, lwd)
        End If
        ' SSE is computed once here, from the given wire's strength, before the standard-specific
        ' Pst.
        SSE = 0.21 * Uts

        If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then '' The Selected Standard is ANSI)
            Pst = 0.5 * Uts / fs
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Pst = 0.45 * Uts / fs
        ElseIf Inputs.stdChoosen = 4 Then
            'shot peening
            If Inputs.cbocoilprocess_1 = 1 Then
                Pst = (0.67 * (0.5 * Uts)) / fs
            Else
                Pst = (0.8 * (0.5 * Uts)) / fs
            End If
        End If

        If Inputs.optspringindex Then
            If Inputs.optspringdia = 1 Then
                lsd = Inputs.txtod - lwd
            ElseIf Inputs.optspringdia = 2 Then
                lsd = Inputs.txtmd
            ElseIf Inputs.optspringdia = 3 Then
                lsd = Inputs.txtid + lwd
            End If
            SI = lsd / lwd
        End If

        If Inputs.optspringindex_1 Then
            SI = Inputs.txtspringIndex
            lsd = SI * lwd
        End If


        If SI < 4 Or SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        ' calculate permissible maximum torsional stress and wahls factor
        WF = (((4 * SI) - 1) / (4 * SI - 4)) + (0.615 / SI)

        ' Deflections as in the static given-spring routine: DFmax comes from the entered coils,
        ' and St and DFmin split it by the force ratio.
        DFmax = (FMax * LN * 8 * lsd ^ 3) / ((lwd ^ 4) * G)

        St = DFmax * (FMax - Fmin) / FMax ' shared ST as DFmin
        DFmin = DFmax - St
        If DFmin > lFL Then
            Check_flag = 1
            FailureNumber = 13
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        'buckling ratio
        Bukl = RegionalObj.FormatNumber((lFL / lsd), "0.0")

        MF = (FMax + Fmin) / 2
        MTS = WF * ((8 * MF * lsd) / (PI * (lwd ^ 3)))


        ' When the denominator is not positive, TSA keeps 0 from CLEAR_ALL_VAR. S_Range then
        ' becomes Pst less the larger of SMN_cal and 0.
        If WF * (Pst - SSE / 2) > 0 Then
            TSA = SSE / 2 * (Pst - MTS) / (WF * (Pst - (SSE / 2)))
        End If

        ' Both deflections scale with force, so DFmin/DFmax equals Fmin/FMax here: 100/300 gives
        ' SMN_cal = Pst/3.
        SMN_cal = ((DFmin) / DFmax) * Pst
        If SMN_cal > TSA Then
            S_Range = Pst - SMN_cal
        Else
            S_Range = Pst - TSA
        End If
        Fmax_cal = WF * ((8 * FMax * lsd) / (PI * (lwd ^ 3)))

        'Calculate active coil
        LN = LN + 2

        Call getSDL()

        If (LN - 2) <> 0 Then
            Pitch = (lFL - lwd) / (LN - 2)
        End If

        If (Pitch < (0.3 * lsd) Or Pitch > (0.6 * lsd)) Then
            Check_flag = 1
            FailureNumber = 14
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If

        If lsd < 0 Then
            Check_flag = 1
            FailureNumber = 10
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If

        If (lsd - lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 11
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If

        If (lsd + lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 12
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        If St < 0 Then
            Check_flag = 1
            FailureNumber = 15
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If
        ' Static and fatigue branches work as in the search routines. Code 3 compares the solid
        ' length with the length at FMax.
        If Inputs.cboFatigue_1 = 0 Then
            If Pst < Fmax_cal Then
                Check_flag = 1
                FailureNumber = 1
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If

            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If SDL > lFL - DFmin - St Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If (Pst > Fmax_cal) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If Pst > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"

                        End If
                    End If
                End If
            End If
        ElseIf Inputs.cboFatigue_1 = 1 Then
            If S_Range < Fmax_cal Then
                Check_flag = 1
                FailureNumber = 9
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If SDL > lFL - DFmin - St Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"

            End If
            If (S_Range > Fmax_cal) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If S_Range > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"

                        End If
                    End If
                End If
            End If
        End If

        If (lsd + lwd) > OD_Var Then
            Check_flag = 1
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If lFL > UL_Var Then
            Check_flag = 1
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"

        End If
        If SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts
        bOuputs.FailureString = FailureString
        'getting O/Ps
        bOuputs = GetOutputsAll(CalIndex:=5, gCheck_flag:=Check_flag, gBukl:=Bukl)

        prepCompSpringAdvanced_D2_F = bOuputs

L0:
    End Function
    ''' <summary>
    ''' Fatigue check of a given spring whose forces come from its lengths. Deflections come from
    ''' the assembly lengths, FMax from the coil formula and Fmin by proportion. The mean stress,
    ''' stress range and Fmax_cal are then computed once. Results go out with CalIndex 7.
    ''' </summary>
    Private Function prepCompSpringAdvanced_D3_F(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts

        On Error GoTo L0

        'prepare basic data

        G = Inputs.txtmodulus
        fs = Inputs.cbosafety


        lFL = Inputs.txtfreelength
        lwd = Inputs.cbowiredia
        LN = Inputs.txtcoils

        If Inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 2 Then '' The Selected Standard is user defined
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Str1 = Fill_Din_Dia(Inputs.txtmaterial)
        ElseIf Inputs.stdChoosen = 4 Then
            If Inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = Inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.startDia) & " and wire_dia <= " & RegionalObj.Convert_LocalisedDecimalNumToDecimalNum(Inputs.endDia)
            End If
        End If

        ' start iteration using request

        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)

        If (DataSet1.Tables(0).Rows.Count() = 0) Then
            Exit Function
        End If
        If IsDBNull(DataSet1.Tables(0).Rows(0)(0)) Then
            Exit Function
        End If

        If IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
            Exit Function
        End If

        nd = Inputs.endDia

        If Temp_UTS = 0 Then
            Uts = Inputs.txtMaterialStrength
        Else
            Uts = WireRowStrength(DataSet1.Tables(0), Temp_UTS, lwd)
        End If
        SSE = 0.21 * Uts


        If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then '' The Selected Standard is ANSI)
            Pst = 0.5 * Uts / fs
        ElseIf Inputs.stdChoosen = 3 Then '' The Selected Standard is DIN
            Pst = 0.45 * Uts / fs

        ElseIf Inputs.stdChoosen = 4 Then
            'shot peening
            If Inputs.cbocoilprocess_1 = 1 Then
                Pst = (0.67 * (0.5 * Uts)) / fs

            Else
                Pst = (0.8 * (0.5 * Uts)) / fs

            End If
        End If

        If Inputs.optspringindex Then
            If Inputs.optspringdia = 1 Then
                lsd = Inputs.txtod - lwd
            ElseIf Inputs.optspringdia = 2 Then
                lsd = Inputs.txtmd
            ElseIf Inputs.optspringdia = 3 Then
                lsd = Inputs.txtid + lwd
            End If

            SI = lsd / lwd
        End If

        If Inputs.optspringindex_1 Then
            SI = Inputs.txtspringIndex

            lsd = SI * lwd
        End If

        ' Here an index under 4 or above SI_Var is code 8, as in the force-given routines.
        If SI < 4 Or SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        ' Same length-to-deflection rules as in the static version.
        If Inputs.cboAssemblyInput = 0 Then
            St = Inputs.txtcompression_1
            FullLength = Inputs.txtfulllength_1
            DFmin = lFL - St - Inputs.txtfulllength_1
            DFmax = DFmin + St
            PreLength = lFL - DFmin
        ElseIf Inputs.cboAssemblyInput = 1 Then
            St = Inputs.txtcompression_1
            PreLength = Inputs.txtprelength_1
            DFmin = lFL - Inputs.txtprelength_1
            DFmax = DFmin + St
            FullLength = PreLength - St
        ElseIf Inputs.cboAssemblyInput = 2 Then
            PreLength = Inputs.txtprelength_1
            FullLength = Inputs.txtfulllength_1
            St = Inputs.txtprelength_1 - Inputs.txtfulllength_1
            DFmin = lFL - Inputs.txtprelength_1
            DFmax = DFmin + St
        End If


        ' calculate permissible maximum torsional stress and wahls factor
        WF = (((4 * SI) - 1) / (4 * SI - 4)) + (0.615 / SI)
        FMax = (DFmax * lwd ^ 4 * G) / (LN * 8 * (lsd ^ 3))
        Fmin = (DFmin * FMax) / (St + DFmin)
        'buckling ratio
        Bukl = RegionalObj.FormatNumber((lFL / lsd), "0.0")

        ' Mean stress, TSA and stress range are computed as in D2_F, but with the FMax and Fmin
        ' just derived from the lengths.
        MF = (FMax + Fmin) / 2
        MTS = WF * ((8 * MF * lsd) / (PI * (lwd ^ 3)))

        If WF * (Pst - SSE / 2) > 0 Then
            TSA = SSE / 2 * (Pst - MTS) / (WF * (Pst - (SSE / 2)))
        End If
        SMN_cal = ((DFmin) / DFmax) * Pst
        If SMN_cal > TSA Then
            S_Range = Pst - SMN_cal
        Else
            S_Range = Pst - TSA
        End If
        Fmax_cal = WF * ((8 * FMax * lsd) / (PI * (lwd ^ 3)))

        'Calculate active coil
        LN = LN + 2

        Call getSDL()

        If (LN - 2) <> 0 Then
            Pitch = (lFL - lwd) / (LN - 2)
        End If

        If (Pitch < (0.3 * lsd) Or Pitch > (0.6 * lsd)) Then
            Check_flag = 1
            FailureNumber = 14
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If lsd < 0 Then
            Check_flag = 1
            FailureNumber = 10
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If (lsd - lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 11
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If (lsd + lwd) < 0 Then
            Check_flag = 1
            FailureNumber = 12
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        ' Both branches add code 16 for a negative Fmin. The fatigue branch also adds code 17 for
        ' a negative Fmax_cal, which a negative FMax from a negative DFmax produces.
        If Inputs.cboFatigue_1 = 0 Then
            If Fmin < 0 Then
                Check_flag = 1
                FailureNumber = 16
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If Pst < Fmax_cal Then
                Check_flag = 1
                FailureNumber = 1
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            ' Solid length is compared with the full length set by the assembly branch.
            If SDL > FullLength Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If (Pst > Fmax_cal) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If Pst > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"
                        End If
                    End If
                End If
            End If
        ElseIf Inputs.cboFatigue_1 = 1 Then
            If Fmin < 0 Then
                Check_flag = 1
                FailureNumber = 16
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If Fmax_cal < 0 Then
                Check_flag = 1
                FailureNumber = 17
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If S_Range < Fmax_cal Then
                Check_flag = 1
                FailureNumber = 9

                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If W_Cnt >= nd Then
                Check_flag = 1
                FailureNumber = 2
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If SDL > FullLength Then
                Check_flag = 1
                FailureNumber = 3
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If
            If LN - 2 < LN_Var Then
                Check_flag = 1
                FailureNumber = 4
                FailureString = FailureString + CStr(FailureNumber) + "##"
            End If

            If (S_Range > Fmax_cal) And (W_Cnt < nd) Then
                If Inputs.cbocoilprocess_1 = 1 Then
                    If Inputs.stdChoosen = 3 Then
                        If S_Range > 600 Then
                            Check_flag = 1
                            FailureNumber = 5
                            FailureString = FailureString + CStr(FailureNumber) + "##"

                        End If
                    End If
                End If
            End If
        End If

        If (lsd + lwd) > OD_Var Then
            Check_flag = 1
            FailureNumber = 6
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If lFL > UL_Var Then
            Check_flag = 1
            FailureNumber = 7
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        If SI > SI_Var Then
            Check_flag = 1
            FailureNumber = 8
            FailureString = FailureString + CStr(FailureNumber) + "##"
        End If

        Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts
        bOuputs.FailureString = FailureString
        'getting O/Ps
        bOuputs = GetOutputsAll(CalIndex:=7, gCheck_flag:=Check_flag, gBukl:=Bukl)

        prepCompSpringAdvanced_D3_F = bOuputs

L0:
    End Function
    ''' <summary>
    ''' Stroke search for the static given-diameter routine. It uses the same stepping and stop
    ''' rules as the loop in D1_M2_F, without the stress checks, because the caller has already
    ''' accepted the wire. It reads Fmin, FMax, G, lwd and lsd from the fields and leaves St, the
    ''' lengths, LN, Pitch and SDL there.
    ''' </summary>
    Private Function D1_M2_A2_Deflection(Inputs As clsCompSpringC.Struct_CompSpgInputs) As clsCompSpringC.Struct_CompSpgOutPuts
        On Error GoTo L0
        Dim bOuputs As clsCompSpringC.Struct_CompSpgOutPuts
        St = 0.1
        Do While St < 100

            ' solving St
            If Inputs.cboAssemblyInput = 0 Then
                FullLength = Inputs.txtfulllength_1
                DFmin = Fmin * St / (FMax - Fmin)
                lFL = FullLength + St + DFmin
                DFmax = DFmin + St
                bOuputs.txtfulllength_1 = FullLength
                bOuputs.txtfreelength = lFL
                ' Preload length is the free length less DFmin, which equals the full length plus
                ' St.
                bOuputs.txtprelength_1 = lFL - DFmin
                bOuputs.txtcompression_1 = St
            ElseIf Inputs.cboAssemblyInput = 1 Then
                PreLength = Inputs.txtprelength_1
                DFmin = Fmin * St / (FMax - Fmin)
                DFmax = DFmin + St
                lFL = PreLength + DFmin
                bOuputs.txtprelength_1 = PreLength
                bOuputs.txtfreelength = lFL
                bOuputs.txtcompression_1 = St
                ' Full length is the preload length less the stroke, and it is written back to
                ' FullLength for the reporting.
                bOuputs.txtfulllength_1 = PreLength - St
                FullLength = bOuputs.txtfulllength_1
            End If

            ' solving ln
            LN = (G * (lwd ^ 4) * DFmax) / (8 * (lsd ^ 3) * FMax)
            ' Coils are computed as in the search routines, so LN again holds active coils + 2.
            LN = RegionalObj.FormatNumber(LN, "0.0")
            LN = LN + 2
            ' solving sdl

            If Inputs.optdeflection_1 Then
                If St >= Inputs.txtmindfelction Then
                    Call getSDL()
                    If (LN - 2) <> 0 Then Pitch = (lFL - lwd) / (LN - 2)

                    If (LN - 2 < 5) Then
                        GoTo L1111
                    ElseIf (LN - 2 >= 5 And Pitch >= (0.55 * lsd)) Then
                        GoTo L1111
                    End If
                    Call getSDL()
                    GoTo L11111
                End If
            ElseIf Inputs.optdeflection_2 Then
                If St < Inputs.txtmaxdeflection Then
                    Call getSDL()
                    If (LN - 2) <> 0 Then Pitch = (lFL - lwd) / (LN - 2)

                    If (LN - 2 < 5) Then
                        GoTo L1111
                    ElseIf (LN - 2 >= 5 And Pitch >= (0.55 * lsd)) Then
                        GoTo L1111
                    End If
                    Call getSDL()
                    GoTo L11111
                Else
                    GoTo L11111
                End If

            End If

L1111:
            St = St + 0.01
        Loop
L11111:
        ' A pitch still above 0.55 of the mean diameter when the loop stops marks the design as
        ' failed without adding a code, so only lblstrengthcheck shows it.
        If Pitch > (0.55 * lsd) Then
            Check_flag = 1

        End If
        Return bOuputs

L0:
    End Function
    ''' <summary>
    ''' Solid length is computed from total coils LN, wire lwd and index SI as SDL = (LN + 1)·lwd
    ''' plus a gap allowance WD·SI_1·(LN − 2)/50, where WD is at least 1 and SI_1 at least 5. Wire
    ''' 3, index 6 and LN 15.7 give 50.1 + 4.93 = 55.03. A wire of 0.5 at index 4 uses WD 1 and SI_1
    ''' 5 in the allowance. The result goes through FormatNumber with pattern "0.00".
    ''' </summary>
    Private Function getSDL()
        On Error GoTo L0
        If lwd < 1 Then
            WD = 1
        ElseIf lwd >= 1 Then
            WD = lwd
        End If
        If SI <= 5 Then
            SI_1 = 5
        ElseIf SI > 5 Then
            SI_1 = SI
        End If

        SMin = (WD * (SI_1) * (LN - 2)) / 50
        SDL = (LN + 1) * lwd + SMin
        SDL = RegionalObj.FormatNumber(SDL, "0.00")
L0:
    End Function
    ''' <summary>
    ''' Must run before SetVar and before any path, since every value is a module field. Without it,
    ''' FailureString would keep the codes, and DataSet1 the wire rows, of the previous call.
    ''' </summary>
    Private Sub CLEAR_ALL_VAR()
        'variables
        OD_Var = 0
        UL_Var = 0
        LN_Var = 0
        SI_Var = 0
        ' SI is cleared here and given its starting value by SetVar, which runs afterwards.
        SI = 0
        MinimumWireDia = 0
        FullLength = 0
        PreLength = 0
        Fmin = 0
        FMax = 0
        Uts = 0
        Pst = 0
        St = 0
        G = 0
        DFmin = 0
        DFmax = 0
        Ast = 0
        WF = 0
        SST = 0
        FSD = 0
        Pitch = 0
        SDL = 0
        Bukl = 0
        SMin = 0
        WD = 0
        SI_1 = 0
        fs = 0
        lsd = 0
        lFL = 0
        LN = 0
        lcdn = 0
        lwd = 0
        nd = 0
        Uval = 0
        Lval = 0
        SSE = 0
        MF = 0
        MTS = 0
        TSA = 0
        SMN_cal = 0
        S_Range = 0
        Fmax_cal = 0
        W_Cnt = 0
        r = 0
        S_Ratio = 0
        D_Ratio = 0
        SD_Ratio = 0
        Flag_2 = 0
        ' Resetting Check_flag to 0 makes lblstrengthcheck True unless a routine raises a failure.
        Check_flag = 0
        Temp_UTS = 0
        Str1 = ""
        FailureNumber = 0
        FailureString = ""
        DataSet1 = New DataSet

    End Sub
    ''' <summary>
    ''' Sets limits by standard and coil process, and gives SI the first index the searches try. A
    ''' standard outside 1 to 4, or a coil process other than 0 or 1 for standards 3 and 4, leaves
    ''' every limit at 0. MinimumWireDia is read only when cbocoilprocess_1 = 1, so the stdChoosen
    ''' 4, process 0 branch does not set it.
    ''' </summary>
    Private Sub SetVar(Inputs As clsCompSpringC.Struct_CompSpgInputs)
        On Error GoTo L0
        If Inputs.stdChoosen = 1 Or Inputs.stdChoosen = 2 Then
            OD_Var = 340
            UL_Var = 1500
            LN_Var = 2
            SI_Var = 20
            SI = 4
            MinimumWireDia = 8
        ElseIf Inputs.stdChoosen = 3 Then

            If Inputs.cbocoilprocess_1 = 0 Then
                OD_Var = 200
                UL_Var = 630
                LN_Var = 2
                SI = 4
                SI_Var = 20
                MinimumWireDia = 8
            ElseIf Inputs.cbocoilprocess_1 = 1 Then
                OD_Var = 460
                UL_Var = 800
                LN_Var = 3
                ' DIN with cbocoilprocess_1 = 1 starts the index at 3 with a ceiling of 12. At SI
                ' 3 the Wahl factor is 11/8 + 0.205 = 1.58.
                SI = 3
                SI_Var = 12
                MinimumWireDia = 8
            End If
        ElseIf Inputs.stdChoosen = 4 Then
            If Inputs.cbocoilprocess_1 = 0 Then
                OD_Var = 200
                UL_Var = 630
                LN_Var = 3
                SI = 4
                SI_Var = 22
            ElseIf Inputs.cbocoilprocess_1 = 1 Then
                OD_Var = 460
                UL_Var = 900
                LN_Var = 3
                SI = 4
                SI_Var = 15
                MinimumWireDia = 8
            End If

        End If
L0:
    End Sub
    ''' <summary>
    ''' Maps an ANSI material number to a wire-table query and sets Temp_UTS to the column read as
    ''' tensile strength. Some tables serve two materials that read different columns; for example,
    ''' 1 and 2 both use spring_SteelWire, with columns 1 and 2. Str1 doubles as the return value,
    ''' so a number not listed returns Str1 unchanged with Temp_UTS at 0.
    ''' </summary>
    Private Function Fill_ANSI_Dia(ByVal SpringMaterial As Int16) As String
        Temp_UTS = 0
        Select Case SpringMaterial
            Case 0 : Temp_UTS = 0 : Str1 = "select * from SpringWireDia_User"
            Case 1 : Temp_UTS = 1 : Str1 = "select * from spring_SteelWire" '13 - 14  16 - 18
            Case 2 : Temp_UTS = 2 : Str1 = "select * from spring_SteelWire" '13 - 18    16 - 22
            Case 3 : Temp_UTS = 1 : Str1 = "select * from SpringStainlessSteel_1"
            Case 4 : Temp_UTS = 1 : Str1 = "select * from SpringStainlessSteel_2" ' 17 - 20
            Case 5 : Temp_UTS = 2 : Str1 = "select * from SpringStainlessSteel_2"
            Case 6 : Temp_UTS = 1 : Str1 = "select * from SpringStainlessSteel_3"
            Case 7, 8, 9, 10 : Temp_UTS = 1 : Str1 = "select * from SpringStainlessSteel_4"
            Case 11 : Temp_UTS = 1 : Str1 = "select * from SpringStainlessSteel_5" ' chrome
            Case 12 : Temp_UTS = 2 : Str1 = "select * from SpringStainlessSteel_5" ' chrome
            Case 13 : Temp_UTS = 1 : Str1 = "select * from SpringStainlessSteel_6"
            Case 14 : Temp_UTS = 2 : Str1 = "select * from SpringStainlessSteel_6"
            Case 15 : Temp_UTS = 1 : Str1 = "select * from SpringStainlessSteel_7"
        End Select
        Return Str1
    End Function
    ''' <summary>
    ''' Same mapping for DIN materials, returning the query in a local variable. An unlisted number
    ''' returns Nothing and leaves Temp_UTS at 0. Materials 2 and 3 share spring_Steel_SMDM and read
    ''' columns 1 and 2.
    ''' </summary>
    Private Function Fill_Din_Dia(ByVal SpringMaterial As Int16) As String

        Temp_UTS = 0
        Dim strQuery As String = Nothing
        Select Case SpringMaterial
            Case 0 : Temp_UTS = 0 : strQuery = "select * from SpringWireDia_User"
            Case 1 : Temp_UTS = 1 : strQuery = "select * from spring_Steel_SL" '17221 - 2
            Case 2 : Temp_UTS = 1 : strQuery = "select * from spring_Steel_SMDM" '13 - 14      '16 -' 17 - 22
            Case 3 : Temp_UTS = 2 : strQuery = "select * from spring_Steel_SMDM" '      16 - 18      '16 -17 - 20
            Case 4 : Temp_UTS = 1 : strQuery = "select * from spring_Steel_SH" '172221 - 3A  'sh 3 - 12
            Case 5 : Temp_UTS = 1 : strQuery = "select * from spring_Steel_DH" '17223 - 1 'dh 3 - 10
            Case 6 : Temp_UTS = 1 : strQuery = "select * from Spring_OilHardened_FDC" '1.5 - 17, 17221 - 4
            Case 7 : Temp_UTS = 1 : strQuery = "select * from Spring_OilHardened_FDCrV" '1.5 - 12, 17223 - 2
            Case 8 : Temp_UTS = 1 : strQuery = "select * from Spring_OilHardened_FDSiCr" '1.5 - 12, 17225 - 2
            Case 9 : Temp_UTS = 1 : strQuery = "select * from spring_Steel_TDCVDC" '1.5 - 12
            Case 10 : Temp_UTS = 1 : strQuery = "select * from spring_Steel_TDCrVVDCrV" '2 - 12
            Case 11 : Temp_UTS = 1 : strQuery = "select * from spring_Steel_TDSiCrVDSiCr" '1.5 - 12
            Case 12 : Temp_UTS = 1 : strQuery = "select * from Spring_StainlessSteel_4310" '17224
            Case 13 : Temp_UTS = 1 : strQuery = "select * from Spring_StainlessSteel_4401" '17221 - 1
            Case 14 : Temp_UTS = 1 : strQuery = "select * from Spring_StainlessSteel_4568" '17221 - 1
        End Select
        Return strQuery
    End Function

    ''' <summary>
    ''' Copies the module fields into a new output structure. CalIndex picks which lengths are
    ''' reported. For 1 and 2 (wire search) these are the stored full length, preload and stroke.
    ''' For 3 and 4 they are preload = free length − DFmin plus the coil count. For 5 to 8, full
    ''' length = preload − St, and 7 and 8 also report the derived forces. Infinite or NaN values
    ''' are reported as 0.
    ''' </summary>
    Public Function GetOutputsAll(ByVal CalIndex As Integer, ByVal gCheck_flag As Short, ByVal gBukl As Double) As clsCompSpringC.Struct_CompSpgOutPuts
        Dim bOutputs As clsCompSpringC.Struct_CompSpgOutPuts

        If CalIndex = 1 Or CalIndex = 2 Then
            If Double.IsInfinity(FullLength) Or Double.IsNaN(FullLength) Then
                bOutputs.txtfulllength_1 = 0
            Else
                bOutputs.txtfulllength_1 = FullLength
            End If
            If Double.IsInfinity(PreLength) Or Double.IsNaN(PreLength) Then
                bOutputs.txtprelength_1 = 0
            Else
                bOutputs.txtprelength_1 = PreLength
            End If
            If Double.IsInfinity(St) Or Double.IsNaN(St) Then
                bOutputs.txtcompression_1 = 0
            Else
                bOutputs.txtcompression_1 = St
            End If
        End If


        If CalIndex = 3 Then
            If Double.IsInfinity(lFL - DFmin) Or Double.IsNaN(lFL - DFmin) Then
                bOutputs.txtprelength_1 = 0
            Else
                bOutputs.txtprelength_1 = lFL - DFmin
            End If
            If Double.IsInfinity(FullLength) Or Double.IsNaN(FullLength) Then
                bOutputs.txtfulllength_1 = 0
            Else
                bOutputs.txtfulllength_1 = FullLength
            End If
            If Double.IsInfinity(St) Or Double.IsNaN(St) Then
                bOutputs.txtcompression_1 = 0
            Else
                bOutputs.txtcompression_1 = St
            End If
            ' Math.Round without a mode rounds halves to even: active coils of 13.7 give 14, and
            ' 12.5 gives 12.
            If Double.IsInfinity(Math.Round((LN - 2), 0)) Or Double.IsNaN(Math.Round((LN - 2), 0)) Then
                bOutputs.txtcoils = 0
            Else
                bOutputs.txtcoils = Math.Round((LN - 2), 0)
            End If
        End If

        If CalIndex = 4 Then
            If Double.IsInfinity(lFL - DFmin) Or Double.IsNaN(lFL - DFmin) Then
                bOutputs.txtprelength_1 = 0
            Else
                bOutputs.txtprelength_1 = lFL - DFmin
            End If
            If Double.IsInfinity(FullLength) Or Double.IsNaN(FullLength) Then
                bOutputs.txtfulllength_1 = 0
            Else
                bOutputs.txtfulllength_1 = FullLength
            End If
            If Double.IsInfinity(St) Or Double.IsNaN(St) Then
                bOutputs.txtcompression_1 = 0
            Else
                bOutputs.txtcompression_1 = St
            End If
            If Double.IsInfinity(Math.Round((LN - 2), 0)) Or Double.IsNaN(Math.Round((LN - 2), 0)) Then
                bOutputs.txtcoils = 0
            Else
                bOutputs.txtcoils = Math.Round((LN - 2), 0)
            End If
        End If


        If CalIndex = 5 Or CalIndex = 6 Then
            If Double.IsInfinity(lFL - DFmin) Or Double.IsNaN(lFL - DFmin) Then
                bOutputs.txtprelength_1 = 0
            Else
                bOutputs.txtprelength_1 = lFL - DFmin
            End If
            ' Full length reuses the preload just stored, so a non-finite preload reported as 0
            ' makes the full length −St.
            If Double.IsInfinity(bOutputs.txtprelength_1 - St) Or Double.IsNaN(bOutputs.txtprelength_1 - St) Then
                bOutputs.txtfulllength_1 = 0
            Else
                bOutputs.txtfulllength_1 = bOutputs.txtprelength_1 - St
            End If
            If Double.IsInfinity(St) Or Double.IsNaN(St) Then
                bOutputs.txtcompression_1 = 0
            Else
                bOutputs.txtcompression_1 = St
            End If

        End If


        If CalIndex = 7 Or CalIndex = 8 Then
            If Double.IsInfinity(lFL - DFmin) Or Double.IsNaN(lFL - DFmin) Then
                bOutputs.txtprelength_1 = 0
            Else
                bOutputs.txtprelength_1 = lFL - DFmin
            End If
            If Double.IsInfinity(bOutputs.txtprelength_1 - St) Or Double.IsNaN(bOutputs.txtprelength_1 - St) Then
                bOutputs.txtfulllength_1 = 0
            Else
                bOutputs.txtfulllength_1 = bOutputs.txtprelength_1 - St
            End If
            If Double.IsInfinity(St) Or Double.IsNaN(St) Then
                bOutputs.txtcompression_1 = 0
            Else
                bOutputs.txtcompression_1 = St
            End If
            If Double.IsInfinity(Fmin) Or Double.IsNaN(Fmin) Then
                bOutputs.txtminimumforce = 0
            Else
                bOutputs.txtminimumforce = Fmin
            End If
            If Double.IsInfinity(FMax) Or Double.IsNaN(FMax) Then
                bOutputs.txtmaximumforce = 0
            Else
                bOutputs.txtmaximumforce = FMax
            End If

        End If

        ' The fields below are reported for every CalIndex. OD is lsd + lwd and ID is lsd − lwd,
        ' so mean diameter 18 on wire 3 gives 21 and 15.
        If Double.IsInfinity(lFL) Or Double.IsNaN(lFL) Then
            bOutputs.txtfreelength = 0
        Else
            bOutputs.txtfreelength = lFL
        End If

        ' Active coils are LN − 2 rounded, because LN holds total coils.
        If Double.IsInfinity(Math.Round((LN - 2), 0)) Or Double.IsNaN(Math.Round((LN - 2), 0)) Then
            bOutputs.lblactivecoils = 0
        Else
            bOutputs.lblactivecoils = Math.Round((LN - 2), 0)
        End If

        If Double.IsInfinity(SDL) Or Double.IsNaN(SDL) Then
            bOutputs.lblsolidlength = 0
        Else
            bOutputs.lblsolidlength = SDL
        End If

        If Double.IsInfinity(lwd) Or Double.IsNaN(lwd) Then
            bOutputs.cbowiredia = 0
        Else
            bOutputs.cbowiredia = lwd
        End If

        If Double.IsInfinity(lsd) Or Double.IsNaN(lsd) Then
            bOutputs.txtmd = 0
        Else
            bOutputs.txtmd = lsd
        End If

        If Double.IsInfinity(lsd + lwd) Or Double.IsNaN(lsd + lwd) Then
            bOutputs.txtod = 0
        Else
            bOutputs.txtod = lsd + lwd
        End If

        If Double.IsInfinity(lsd - lwd) Or Double.IsNaN(lsd - lwd) Then
            bOutputs.txtid = 0
        Else
            bOutputs.txtid = lsd - lwd
        End If

        If Double.IsInfinity(SI) Or Double.IsNaN(SI) Then
            bOutputs.txtspringIndex = 0
        Else
            bOutputs.txtspringIndex = SI
        End If

        ' Coil space is the pitch less the wire: 5.62 − 3 = 2.62.
        If Double.IsInfinity(Pitch) Or Double.IsNaN(Pitch) Then
            bOutputs.lblpitch = 0
        Else
            bOutputs.lblpitch = Pitch

        End If

        If Double.IsInfinity(Pitch - lwd) Or Double.IsNaN(Pitch - lwd) Then
            bOutputs.lblcoilspace = 0
        Else
            bOutputs.lblcoilspace = Pitch - lwd
        End If

        If Double.IsInfinity(DFmin) Or Double.IsNaN(DFmin) Then
            bOutputs.lblpredeflection = 0
        Else
            bOutputs.lblpredeflection = DFmin
        End If
        If Double.IsInfinity(DFmax) Or Double.IsNaN(DFmax) Then
            bOutputs.lbltotaldeflection = 0
        Else
            bOutputs.lbltotaldeflection = DFmax
        End If
        ' The code sets Check_flag only to 0 or 1, so lblstrengthcheck is set in every case.
        If Check_flag = 1 Then
            bOutputs.lblstrengthcheck = False
        ElseIf Check_flag = 0 Then
            bOutputs.lblstrengthcheck = True
        End If
        ' The buckling check was asked for in the inputs A_CALCULATE was given.
        If BuckleInputs.chkbuckle = 1 Then
            ' lblbuckleratio is True only when the free length over mean diameter, formatted with
            ' "0.0", exceeds 2.6; 80 over 18 gives about 4.4, so True. Without chkbuckle = 1 the
            ' field keeps its default.
            If Bukl <= 2.6 Then
                If Double.IsInfinity(CDbl(0)) Or Double.IsNaN(CDbl(0)) Then
                    bOutputs.lblbuckleratio = False
                Else
                    bOutputs.lblbuckleratio = False
                End If
            ElseIf Bukl > 2.6 Then
                If Double.IsInfinity(CDbl(-1)) Or Double.IsNaN(CDbl(-1)) Then
                    bOutputs.lblbuckleratio = False
                Else
                    bOutputs.lblbuckleratio = True
                End If
            End If
        End If

        ' Spring rate FMax/DFmax, computed only when the deflection is nonzero: 300/30 = 10.
        If DFmax <> 0 Then
            If Double.IsInfinity(FMax / DFmax) Or Double.IsNaN(FMax / DFmax) Then
                bOutputs.lblspringconstant = 0
            Else
                bOutputs.lblspringconstant = FMax / DFmax
            End If
        End If

        If Double.IsInfinity(WF) Or Double.IsNaN(WF) Then
            bOutputs.lblwahlsfactor = 0
        Else
            bOutputs.lblwahlsfactor = WF
        End If
        ' Ast is recomputed into the module field here. With no wire, both stresses are reported
        ' as 0 instead of dividing by zero.
        If lwd = 0 Then
            Ast = 0

            If Double.IsInfinity(CDbl(0)) Or Double.IsNaN(CDbl(0)) Then
                bOutputs.lblprestress = 0
            Else
                bOutputs.lblprestress = 0
            End If

            If Double.IsInfinity(CDbl(0)) Or Double.IsNaN(CDbl(0)) Then
                bOutputs.lblfullstress = 0
            Else
                bOutputs.lblfullstress = 0
            End If

        Else
            Ast = (8 * SI * FMax * WF) / (PI * (lwd ^ 2))

            ' The stress at Fmin (prestress) and at FMax (full stress) use the same formula as
            ' Ast.
            If Double.IsInfinity((8 * SI * Fmin * WF) / (PI * (lwd ^ 2))) Or Double.IsNaN((8 * SI * Fmin * WF) / (PI * (lwd ^ 2))) Then
                bOutputs.lblprestress = 0
            Else
                bOutputs.lblprestress = (8 * SI * Fmin * WF) / (PI * (lwd ^ 2))
            End If

            If Double.IsInfinity((8 * SI * FMax * WF) / (PI * (lwd ^ 2))) Or Double.IsNaN((8 * SI * FMax * WF) / (PI * (lwd ^ 2))) Then
                bOutputs.lblfullstress = 0
            Else
                bOutputs.lblfullstress = (8 * SI * FMax * WF) / (PI * (lwd ^ 2))
            End If
        End If
        If Double.IsInfinity(Uts) Or Double.IsNaN(Uts) Then
            bOutputs.lbltensilestrength = 0
        Else
            bOutputs.lbltensilestrength = Uts
        End If
        If Double.IsInfinity(Pst) Or Double.IsNaN(Pst) Then
            bOutputs.lblshearstress = 0
        Else
            bOutputs.lblshearstress = Pst
        End If

        ' Geometry fails for a non-positive free length, active coil count, mean diameter or wire,
        ' or when the solid length exceeds the reported preload length. For CalIndex 1 and 2 that
        ' preload is PreLength; for 3 to 8 it is free length − DFmin.
        If lFL <= 0 Or (LN - 2) <= 0 Or lsd <= 0 Or lwd <= 0 Then
            bOutputs.IsGeometryFailed = True
        End If
        If bOutputs.IsGeometryFailed = False Then
            If SDL > bOutputs.txtprelength_1 Then
                bOutputs.IsGeometryFailed = True
            End If
        End If

        bOutputs.FailureString = FailureString

        Return bOutputs
    End Function

    ''' <summary>The strength in column StrengthColumn of the wire table's row of wire diameter WireDiameter; the first row's when no row has it.</summary>
    Friend Function WireRowStrength(ByVal Table As DataTable, ByVal StrengthColumn As Integer, ByVal WireDiameter As Double) As Object
        ' The first row's strength is the fallback when no row matches the given wire diameter.
        WireRowStrength = Table.Rows(0)(StrengthColumn)
        For Each lRow As DataRow In Table.Rows
            ' Diameters match within 0.0001 to absorb floating-point differences. When several
            ' rows match, the last one wins, because the loop does not stop at the first match.
            If Math.Abs(lRow(0) - WireDiameter) < 0.0001 Then WireRowStrength = lRow(StrengthColumn)
        Next
    End Function
End Module
