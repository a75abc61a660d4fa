' Sizes extension springs with hooks or eyes. It either searches wire diameters read from SQLite
' tables, and spring ratios, for a design that passes stress and coil-count limits, or works from
' a given wire and diameter to derive coils, lengths or forces. A_CALCULATE opens the connection,
' resets the module fields with clear_all_results, sets limits with SetVar, then dispatches on
' G_SSC, G_DT and G_DAD to one of nine prep functions. These share the module fields as working
' state, append numeric failure codes to FailureString, and finish in GetOutputsAll, which copies
' the fields into the output structure. Each prep function relies on that reset having run first.
Option Strict Off

Imports System.Data.SQLite
Imports System.Math
Module TensSpringAdv_Cal
    ''' <summary>
    ''' Module-level π used in every stress and initial-tension formula below; inside this module
    ''' the name resolves here rather than to Math.PI brought in by the Imports.
    ''' </summary>
    Const PI As Double = 3.141592653589793
    Dim DbFilePath As String, DbPath As String, DbDriver As String, PartFilePath As String, qstr As String
    ''' <summary>
    ''' rado is opened per call by A_CALCULATE and closed there, and every prep function points
    ''' SqlCommand at it. Str1 holds the wire-table query chosen from stdChoosen and txtmaterial.
    ''' DataAdapter1 fills DataSet1 from it, so Tables(0) is the wire list each search walks row by
    ''' row: column 0 is the diameter and column Temp_UTS the strength.
    ''' </summary>
    Dim rado As New SQLiteConnection, Str1 As String, DataAdapter1 As New SQLiteDataAdapter
    ''' <summary>
    ''' DataSet1 is replaced by clear_all_results at each call, so Tables(0) starts empty. OD_Var,
    ''' UL_Var, LN_Var and SI_Var are the outside-diameter, unloaded-length, coil-count and ratio
    ''' limits that SetVar fills per standard. The final checks compare against them for failure
    ''' codes 6, 7, 4 and 8.
    ''' </summary>
    Dim DataSet1 As DataSet = New DataSet, SqlCommand As New SQLiteCommand, OD_Var As Double, UL_Var As Double, LN_Var As Double, SI_Var As Double
    Dim arr(10, 10) As String, Fmin As Double, Fmax As Double, UTS As Double, PST As Double, ST As Double, G As Double, DFmin As Double
    Dim DFmax As Double, DF_Limit As Double, SI As Double, AST As Double, WF As Double, PT As Double, SST As Double, FSD As Double, SC As Double
    ''' <summary>
    ''' These hold the current trial while a search runs and the final design after it: the prep
    ''' functions write them, the failure checks read them, and GetOutputsAll copies them out. None
    ''' is passed as a parameter, so a value set by one step, such as HT from getHookType or CL from
    ''' the coil formulas, is what the next step sees. ST is reported as the stroke, PL as the
    ''' preload length and CL as the coiled length.
    ''' </summary>
    Dim FST As Double, IT As Double, PL As Double, FL As Double, PL_cal As Double, PL_2 As Double, CL As Double, PITCH As Double, HT As Double, HT_cal As Double, HT_given As Double, HTP As String, HF_cal As Double, HTmin As Double, OD As Double, MD As Double, ID As Double, FS As Double, Uval As Double, Lval As Double
    ''' <summary>
    ''' lwd is the wire diameter from column 0 or cbowiredia. lsd is the diameter midway between the
    ''' OD and ID it yields (OD = lsd + lwd, ID = lsd - lwd), and ln is the coil count from the
    ''' deflection formula, reported as ln + 1. nd is inputs.endDia, the bound on the pass counter
    ''' W_Cnt. After clear_all_results zeroes Flag_check it is only ever set to 1, so any failed
    ''' check in a call marks the whole result failed. HK is the hook index from getHookType.
    ''' </summary>
    Dim lsd As Double, lFL As Double, ln As Double, lcdn As Double, lwd As Double, nd As Double, W_Cnt As Double, Flag_1 As Short, Flag_check As Short, HK As Short
    ''' <summary>
    ''' Temp_UTS is the strength column index in the wire rows; 0 means the strength comes from
    ''' inputs.txtMaterialStrength instead. Fill_ANSI_Dia and Fill_Din_Dia set it as a side effect
    ''' of building the query. Reduce_InitialTension is the percentage used by the stdChoosen = 4
    ''' initial-tension formula. MinimumWireDia is the smallest wire accepted when cbocoilprocess_1
    ''' = 1.
    ''' </summary>
    Dim Temp_UTS As Short, Reduce_InitialTension As Double, MinimumWireDia As Double
    Dim FailureNumber As Integer
    ''' <summary>
    ''' Failure codes are stored as numbers, each followed by "##", for example "1##6##" for codes 1
    ''' and 6. The prep functions reset it to empty before their checks. GetOutputsAll may append
    ''' code 2 for geometry before copying it into the result.
    ''' </summary>
    Dim FailureString As String = "##"
    ''' <summary>
    ''' Both helper objects are created at the start of A_CALCULATE and set to Nothing at its end,
    ''' so the prep functions can use RegionalObj1 only while a calculation is running.
    ''' </summary>
    Private dbObj1 As SEERCommon.SEERDataBaseClass
    Private RegionalObj1 As SEERCommon.SEERReginalSetttingsClass
    ''' <summary>
    ''' Entry point: returns one computed design per call. G_SSC chooses the family (1 searches wire
    ''' tables, 2 and 3 work from a given wire). G_DT picks the variant within family 1, and G_DAD
    ''' splits variants 3 and 4 by deflection mode. Values outside these leave results as declared,
    ''' with no prep function run.
    ''' </summary>
    Public Function A_CALCULATE(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        ' A run-time error anywhere here jumps to L0, which still closes the connection and
        ' returns what results holds by then. The prep functions have their own handlers, so their
        ' errors end inside them instead.
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs
        RegionalObj1 = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        dbObj1 = New SEERCommon.SEERDataBaseClass("DTSEERV19")
        ' The connection depends on stdChoosen, the same value that later picks the query, the
        ' strength factor and the limits in SetVar.
        rado = dbObj1.OpenConnection(inputs.stdChoosen)
        ' Without a connection nothing is computed: control goes straight to L0 and the caller
        ' gets results as declared.
        If IsNothing(rado) Then
            GoTo L0
        End If
        ' Order matters here. clear_all_results zeroes every limit field and SetVar then sets
        ' them. Calling SetVar first would leave OD_Var, SI_Var and the others at 0, so the SI
        ' loops would never run.
        Call clear_all_results(results)
        Call SetVar(inputs)
        ' Dispatch: G_DT 1 and 2 search SI for each wire row; 3 and 4 take the diameters from G_DI
        ' and keep the first wire that passes stress; 5 sweeps the minimum force; G_SSC 2 and 3
        ' take the wire from cbowiredia.
        If inputs.G_SSC = 1 Then
            If inputs.G_DT = 1 Then
                results = prepTensionSpringAdvanced_D1_M1(inputs)
            ElseIf inputs.G_DT = 2 Then
                results = prepTensionSpringAdvanced_D1_M2(inputs)
            ElseIf inputs.G_DT = 3 Then
                If inputs.G_DAD = 0 Then
                    results = prepTensionSpringAdvanced_D1_M3_A2_A3_Deflection(inputs)
                ElseIf inputs.G_DAD = 1 Then
                    results = prepTensionSpringAdvanced_D1_M3_A1_Deflection(inputs)
                End If
            ElseIf inputs.G_DT = 4 Then
                If inputs.G_DAD = 0 Then
                    results = prepTensionSpringAdvanced_D1_M4_A2_A3_Deflection(inputs)
                ElseIf inputs.G_DAD = 1 Then
                    results = prepTensionSpringAdvanced_D1_M4_A1_Deflection(inputs)
                End If
            ElseIf inputs.G_DT = 5 Then
                results = prepTensionSpringAdvanced_D1_M5(inputs)
            End If
        ElseIf inputs.G_SSC = 2 Then
            results = prepTensionSpringAdvanced_D2_M1(inputs)
        ElseIf inputs.G_SSC = 3 Then
            results = prepTensionSpringAdvanced_D3_M1(inputs)
        End If
' Reached after the dispatch as well as on an error. The state check avoids closing a connection
' that is not open.
L0:     If Not IsNothing(rado) AndAlso rado.State = ConnectionState.Open Then rado.Close()
        dbObj1 = Nothing
        RegionalObj1 = Nothing
        Return results
    End Function
#Region "RBM"
    Private Sub clear_RBM_variables()
        On Error Resume Next
    End Sub
#End Region

#Region "Advanced Mode"

#Region "Conical spring"

#Region "Given data - free part maximum OD"
    ''' <summary>
    ''' Searches wire rows from the query and, for each one, the ratio SI from 4 upward in steps of
    ''' 0.1 until SI_Var. It looks for the first pair whose stress is below PST, whose coil count
    ''' reaches LN_Var and whose leftover length between coils and preload length fits a hook band.
    ''' It then records the hook type found and jumps to L2 for the checks.
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D1_M1(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs
        Fmin = inputs.txtminimumforce : Fmax = inputs.txtmaximumforce : G = inputs.txtmodulus : FS = inputs.cbosafety
        ' G_IAD says which two of full length, preload length and stroke are given; the third is
        ' derived and returned. For example, G_IAD = 1 with full length 80 and stroke 20 gives PL
        ' = 60. SC is the force change per unit of stroke; a zero stroke makes it infinite, which
        ' GetOutputsAll reports as 0.
        If inputs.G_IAD = 1 Then
            ST = inputs.txtWorkStrk
            PL = inputs.txtfulllength - ST
            results.txtprelength = PL
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 2 Then
            ST = inputs.txtWorkStrk
            PL = inputs.txtprelength
            results.txtfulllength = PL + ST
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 3 Then
            PL = inputs.txtprelength
            ST = inputs.txtfulllength - PL
            results.txtWorkStrk = ST
            SC = (Fmax - Fmin) / ST
        End If
        ' stdChoosen 1 and 3 build the query through helpers that also set Temp_UTS. For 2 and 4,
        ' txtmaterial 0 selects the user table; otherwise the query takes all wires between
        ' startDia and endDia, with txtmaterial itself as the strength column.
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                ' startDia and endDia pass through Convert_LocalisedDecimalNumToDecimalNum before
                ' being joined into the SQL text, so the query returns only rows with wire_dia
                ' inside that range.
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            ' For material 0 the percentage is forced to 30 whatever the input says; otherwise the
            ' input value is kept.
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        ' nd bounds both the pass counter and the last-wire test lwd = nd below.
        nd = inputs.endDia
        ' W_Cnt starts at 0 and rises by 1 after each full pass over the rows, so with nd = 5 the
        ' rows are scanned up to six times (W_Cnt 0 to 5). If no design is found, W_Cnt ends at or
        ' above nd, which the checks at L2 report as failure 2. Each pass calls Fill again with
        ' the same query.
        While (W_Cnt <= nd)
            SqlCommand.Connection = rado
            SqlCommand.CommandText = Str1
            DataAdapter1.SelectCommand = SqlCommand
            DataAdapter1.Fill(DataSet1)
            ' An empty result, a null diameter or a null strength in the first row ends the
            ' function through L0. The caller then gets the default value, without checks or
            ' GetOutputsAll.
            If DataSet1.Tables(0).Rows.Count = 0 _
                OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                GoTo L0
            End If
            For N = 0 To DataSet1.Tables(0).Rows.Count - 1
                ' SI restarts at 4 for each wire row, the lower bound the ratio search always
                ' uses.
                SI = 4
                lwd = DataSet1.Tables(0).Rows(N)(0)
                nd = inputs.endDia
                ' When cbocoilprocess_1 = 1, wires thinner than MinimumWireDia are skipped
                ' entirely; with any other process value every row is tried.
                If Not (inputs.cbocoilprocess_1 = 1 AndAlso lwd < MinimumWireDia) Then
                    If Temp_UTS = 0 Then
                        UTS = inputs.txtMaterialStrength
                    Else
                        UTS = DataSet1.Tables(0).Rows(N)(Temp_UTS)
                    End If
                    ' PST is the allowed stress for this row: 0.5·UTS/FS for stdChoosen 1 and 2,
                    ' 0.45·UTS/FS for 3, and 0.67 or 0.8 of 0.5·UTS/FS for 4. With UTS 1800 and FS
                    ' 1.2 these give 750, 675, and 502.5 or 600.
                    If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                        PST = 0.5 * UTS / FS
                    ElseIf inputs.stdChoosen = 3 Then
                        PST = 0.45 * UTS / FS
                        If inputs.cbocoilprocess_1 = 1 Then
                            ' For stdChoosen 3 with cbocoilprocess_1 = 1, a row whose PST exceeds
                            ' 600 is skipped; the same condition is reported later as failure 5.
                            If PST > 600 Then
                                Continue For
                            End If
                        End If
                    ElseIf inputs.stdChoosen = 4 Then
                        If inputs.cbocoilprocess_1 = 1 Then
                            PST = 0.67 * (0.5 * UTS) / FS
                        Else
                            PST = 0.8 * (0.5 * UTS) / FS
                        End If
                    End If
                    ' The ratio search. Both tests below get worse as SI grows: the stress AST
                    ' rises with SI·WF, and ln falls with the cube of lsd. That is why a failing
                    ' stress or coil test leaves this loop for the next wire instead of trying a
                    ' larger SI.
                    While (SI <= SI_Var)
                        ' The Wahl correction (4·SI − 1)/(4·SI − 4) + 0.615/SI. At SI = 4 it is
                        ' 15/12 + 0.154 = 1.404; at SI = 10 it is 39/36 + 0.062 = 1.145. SI = 1
                        ' would divide by zero, but in this loop SI starts at 4.
                        WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                        lsd = SI * lwd
                        ' With G_ST = 1 the spring has initial tension, and FST is a stress from
                        ' one of three rules. The rules are (0.135 − 0.00625·SI)·UTS for
                        ' stdChoosen 3, G/(100·SI) scaled by Reduce_InitialTension percent for 4,
                        ' and 300/SI + 30 otherwise. At SI = 8 the last rule gives 67.5; with G
                        ' 81500 and 30 percent, the second gives 30.56.
                        If inputs.G_ST = 1 Then
                            If inputs.stdChoosen = 3 Then
                                FST = (0.135 - 0.00625 * lsd / lwd) * UTS
                            Else
                                If inputs.stdChoosen = 4 Then
                                    FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                                Else
                                    FST = (300 / SI) + 30
                                End If
                            End If
                            ' IT turns that stress into a force, π·lwd³·FST/(8·lsd·WF). With lwd
                            ' 2, lsd 16, FST 67.5 and WF 1.184 it is 1696.5/151.6 ≈ 11.19.
                            IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
                        Else
                            FST = 0
                            IT = 0
                        End If
                        ' DFmin is the deflection already present at the preload. It is found by
                        ' sharing the stroke in proportion to the force above IT: Fmin 50, Fmax
                        ' 150, ST 20 and IT 11.19 give 38.81·20/100 ≈ 7.76. Equal forces divide by
                        ' zero, and Fmin below IT gives a negative value, reported as failure 3.
                        DFmin = (Fmin - IT) * ST / (Fmax - Fmin)
                        ' Designs needing less than 0.5 of preload deflection are passed over
                        ' without any further test, and the SI loop moves on.
                        If DFmin > 0.5 Then
                            DFmax = DFmin + ST
                            ' ln is G·lwd⁴·DFmin/(8·(Fmin − IT)·lsd³). Since DFmin/(Fmin − IT)
                            ' equals ST/(Fmax − Fmin), IT cancels out. With G 81500, lwd 2, lsd
                            ' 16, ST 20 and a force change of 100, ln = 1 304 000·20/(8·4096·100)
                            ' ≈ 7.96 whatever IT is.
                            ln = (G * (lwd ^ 4) * DFmin) / (8 * (Fmin - IT) * (lsd ^ 3))
                            ' AST is the corrected stress at Fmax, 8·SI·Fmax·WF/(π·lwd²), the same
                            ' as 8·lsd·Fmax·WF/(π·lwd³). With SI 8, Fmax 100, WF 1.184 and lwd 2
                            ' it is 7577.6/12.57 ≈ 603, which passes a PST of 750.
                            AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
                            SST = (8 * SI * FSD * WF) / (PI * lwd ^ 2)
                            ' Both tests must hold; otherwise the Else below decides between
                            ' moving to the next wire and giving up at the last one.
                            If PST > AST And ln >= LN_Var Then
                                If inputs.G_ST = 1 Then
                                    ' CL takes 1.03 wire diameters for each of ln + 1 coils, for
                                    ' example 1.03·8.96·2 ≈ 18.46. Without initial tension the
                                    ' coils are spaced at 0.35·lsd instead, giving 5.6·7.96 + 2 ≈
                                    ' 46.6 for lsd 16.
                                    CL = 1.03 * (ln + 1) * lwd
                                ElseIf inputs.G_ST = 2 Then
                                    PITCH = 0.35 * lsd
                                    CL = (PITCH * ln) + lwd
                                End If
                                ' HTmin is 1.1·(lsd − lwd), the smallest allowance tried; with lsd
                                ' 16 and lwd 2 that is 15.4.
                                HTmin = (RegionalObj1.FormatNumber(1.1 * (lsd - lwd), "0.00"))
                                ' HT here is the whole length left for both hooks once coils and
                                ' preload deflection are taken from PL: 60 − 18.46 − 7.76 = 33.78
                                ' in the running example. GetOutputsAll later reports half of the
                                ' final leftover per hook.
                                HT = PL - CL - DFmin
                                If HT > HTmin Then
                                    ' G_DSD = 1 classifies HT into two open bands of multiples of
                                    ' lsd − lwd: between 1.1 and 1.6 gives hook type 0, between
                                    ' 1.6 and 2.2 gives type 1. With lsd − lwd = 14 the bands are
                                    ' 15.4–22.4 and 22.4–30.8, so HT 20 gives type 0. HT exactly
                                    ' 22.4 fits neither, because both tests are strict, and the
                                    ' search continues.
                                    If inputs.G_DSD = 1 Then
                                        Lval = RegionalObj1.FormatNumber(1.1 * (lsd - lwd), "0.00")
                                        Uval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                                        If HT > Lval And HT < Uval Then
                                            results.cboHookType = 0
                                            GoTo L2
                                        Else
                                            Lval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                                            Uval = RegionalObj1.FormatNumber(2.2 * (lsd - lwd), "0.00")
                                            If HT > Lval And HT < Uval Then
                                                results.cboHookType = 1
                                                GoTo L2
                                            End If
                                        End If
                                    ElseIf inputs.G_DSD = 2 Then
                                        ' G_DSD = 2 first requires the inside diameter lsd − lwd
                                        ' to be at least Guide_txtmininsidedia. If it is not,
                                        ' nothing happens and the SI loop moves on.
                                        Uval = RegionalObj1.FormatNumber(2.2 * (lsd - lwd), "0.00")
                                        If lsd >= inputs.Guide_txtmininsidedia + lwd Then
                                            ' Starting from the band edge 2.2·(lsd − lwd), the
                                            ' hook space is fitted by stretching CL until coils,
                                            ' preload deflection and that edge add up to PL.
                                            ' Example: CL 18.46, DFmin 7.76, Uval 30.8 and PL 60
                                            ' give PL_cal 57, CL 21.46, HT 15.39 and HF_cal 1.099,
                                            ' so hook type 1. A pass that reaches PL_cal ≤ PL
                                            ' jumps to L2 even when HF_cal fits neither band.
                                            While Uval <= HT
                                                PL_cal = RegionalObj1.FormatNumber(CL + DFmin + Uval, "0")
                                                If PL_cal > PL Then
                                                    Exit While
                                                ElseIf PL_cal <= PL Then
                                                    CL = CL + (PL - PL_cal)
                                                    HT = (PL - (CL + DFmin)) / 2
                                                    HF_cal = RegionalObj1.FormatNumber(HT / (lsd - lwd), "0.000")
                                                    If HF_cal >= 0.55 And HF_cal < 0.8 Then
                                                        results.cboHookType = 0
                                                        GoTo L2
                                                    ElseIf HF_cal >= 0.8 And HF_cal <= 1.1 Then
                                                        results.cboHookType = 1
                                                        GoTo L2
                                                    End If
                                                    GoTo L2
                                                End If
                                                Uval -= 0.01
                                            End While
                                        ElseIf lsd < inputs.Guide_txtmininsidedia + lwd Then
                                        End If
                                    ElseIf inputs.G_DSD = 3 Then
                                        Uval = RegionalObj1.FormatNumber(2.2 * (lsd - lwd), "0.00")
                                        ' G_DSD = 3 is the same fit under an outer limit: the
                                        ' outside diameter lsd + lwd must not exceed
                                        ' Guide_txtmaxouterdia.
                                        If lsd <= inputs.Guide_txtmaxouterdia - lwd Then
                                            While Uval <= HT
                                                PL_cal = RegionalObj1.FormatNumber(CL + DFmin + Uval, "0")
                                                If PL_cal > PL Then
                                                    Exit While
                                                ElseIf PL_cal <= PL Then
                                                    CL = CL + (PL - PL_cal)
                                                    HT = (PL - (CL + DFmin)) / 2
                                                    HF_cal = RegionalObj1.FormatNumber(HT / (lsd - lwd), "0.000")
                                                    If HF_cal >= 0.55 And HF_cal < 0.8 Then
                                                        results.cboHookType = 0
                                                        GoTo L2
                                                    ElseIf HF_cal >= 0.8 And HF_cal <= 1.1 Then
                                                        results.cboHookType = 1
                                                        GoTo L2
                                                    End If
                                                    GoTo L2
                                                End If
                                                Uval -= 0.01
                                            End While
                                        ElseIf lsd > inputs.Guide_txtmaxouterdia - lwd Then
                                        End If
                                    End If
                                End If
                            Else
                                ' Stress or coil count failed. A larger SI only makes both worse,
                                ' so the loop goes to the next wire. At the last wire (its
                                ' diameter equal to endDia), W_Cnt is set to nd so that L2 reports
                                ' failure 2 along with the failing test.
                                If lwd = nd Then
                                    W_Cnt = nd
                                    GoTo L2
                                Else
                                    Exit While
                                End If
                            End If
                        End If
' SI advances by 0.1, so the range 4 to 20 gives about 161 trials per wire.
L1:                     If SI > SI_Var Then
                            Exit While
                        Else
                            SI += 0.1
                        End If
                    End While
                End If
            Next
            ' End of a pass over the rows; the loop head explains how W_Cnt and nd bound the
            ' passes.
            If W_Cnt >= nd Then
                Exit While
            Else
                W_Cnt = W_Cnt + 1
            End If
        End While
' Reached on success by GoTo, on last-wire failure, or when the passes run out. The checks read
' whatever trial values the search left in the module fields.
L2:
        ' Codes are rebuilt from empty here, so the "##" start set by clear_all_results does not
        ' reach the result.
        FailureString = "" : FailureNumber = 0
        ' Failure 1: the last trial's stress exceeds the allowed value. When the two are equal,
        ' neither this test nor the later PST > AST test holds.
        If PST < AST Then
            Flag_check = 1
            FailureNumber = 1
            FailureString = FailureString & FailureNumber & "##"
        End If
        ' Failure 2: the search ran out of wires, either through the last-wire branch or the pass
        ' counter.
        If W_Cnt >= nd Then
            Flag_check = 1
            FailureNumber = 2
            FailureString = FailureString & FailureNumber & "##"
        End If
        If DFmin < 0 Then
            Flag_check = 1
            FailureNumber = 3
            FailureString = FailureString & FailureNumber & "##"
        End If
        If ln < LN_Var Then
            Flag_check = 1
            FailureNumber = 4
            FailureString = FailureString & FailureNumber & "##"
        End If
        ' Failure 5 covers stdChoosen 3 with cbocoilprocess_1 = 1, where PST exceeded 600 on a
        ' design that otherwise passed the stress test before the passes ran out.
        If PST > AST And W_Cnt < nd Then
            If inputs.cbocoilprocess_1 = 1 Then
                If inputs.stdChoosen = 3 Then
                    If PST > 600 Then
                        Flag_check = 1
                        FailureNumber = 5
                        FailureString = FailureString & FailureNumber & "##"
                    End If
                End If
            End If
        End If
        ' Failure 6: lsd + lwd, the outside diameter, is over OD_Var from SetVar (340, 160, 300,
        ' 200 or 460 depending on standard and process).
        If lsd + lwd > OD_Var Then
            Flag_check = 1
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If
        ' Failure 7: PL − DFmin, the unloaded length, exceeds UL_Var.
        If PL - DFmin > UL_Var Then
            Flag_check = 1
            FailureNumber = 7
            FailureString = FailureString & FailureNumber & "##"
        End If
        ' Failure 8: SI passed SI_Var, which happens when the ratio loop ran to its end on the
        ' last trial.
        If SI > SI_Var Then
            Flag_check = 1
            FailureNumber = 8
            FailureString = FailureString & FailureNumber & "##"
        End If
        results.FailureString = FailureString
        ' GetOutputsAll completes results: it replaces FailureString and the lengths set under
        ' G_IAD and keeps the hook type chosen above. The failure codes reach the caller through
        ' the module field FailureString, which GetOutputsAll copies and may extend.
        results = GetOutputsAll(1, results)
        Return results
' L0 is reached only by an error or the empty-table guard. The function then returns the default
' value of its type, with no checks or output copy.
L0:
    End Function
    ''' <summary>
    ''' Resets the trial and limit fields to 0, the strings to their starting values and DataSet1 to
    ''' a new empty set, so a call never sees a previous call's trial values or rows.
    ''' </summary>
    Private Sub clear_all_results(ByVal outputs As clsTensSpringC.Struct_TensSpgOutputs)
        On Error Resume Next
        OD_Var = 0 : UL_Var = 0 : LN_Var = 0 : SI_Var = 0 : Fmin = 0 : Fmax = 0 : UTS = 0 : PST = 0 : ST = 0 : G = 0
        DFmin = 0 : DFmax = 0 : DF_Limit = 0 : SI = 0 : AST = 0 : WF = 0 : PT = 0 : SST = 0 : FSD = 0 : SC = 0
        FST = 0 : IT = 0 : PL = 0 : FL = 0 : PL_cal = 0 : PL_2 = 0 : CL = 0 : PITCH = 0 : HT = 0 : HT_cal = 0
        HT_given = 0 : HTP = "" : HF_cal = 0 : HTmin = 0 : OD = 0 : MD = 0 : ID = 0 : FS = 0
        lsd = 0 : lFL = 0 : ln = 0 : lcdn = 0 : lwd = 0 : nd = 0 : W_Cnt = 0 : Flag_1 = 0 : Flag_check = 0 : HK = 0
        Temp_UTS = 0 : Reduce_InitialTension = 0 : MinimumWireDia = 0 : Uval = 0 : Lval = 0
        FailureNumber = 0 : FailureString = "##"
        ' A new DataSet makes Tables(0) hold this call's rows only; filling the old set would add
        ' the new query's rows to the old table.
        DataSet1 = New DataSet
    End Sub
#End Region

#Region "Given data- change the deflection"
    ''' <summary>
    ''' Same search as D1_M1, but the hook type is taken from cboHookTypeListIndex instead of
    ''' chosen. For each wire and SI it checks whether the given type's band of hook space fits
    ''' between the coils and PL, and sets HT accordingly.
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D1_M2(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs
        ' PL is first taken from txtprelength and then replaced by the G_IAD branch that applies.
        Fmin = inputs.txtminimumforce : Fmax = inputs.txtmaximumforce : G = inputs.txtmodulus : PL = inputs.txtprelength : FS = inputs.cbosafety
        If inputs.G_IAD = 1 Then
            ST = inputs.txtWorkStrk
            PL = inputs.txtfulllength - ST
            results.txtprelength = PL
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 2 Then
            ST = inputs.txtWorkStrk
            PL = inputs.txtprelength
            results.txtfulllength = PL + ST
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 3 Then
            PL = inputs.txtprelength
            ST = inputs.txtfulllength - PL
            results.txtWorkStrk = ST
            SC = (Fmax - Fmin) / ST
        End If
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        nd = inputs.endDia
        ' The wire table is filled once here, before the passes, so repeated passes walk the same
        ' rows.
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        While (W_Cnt <= nd)
            If DataSet1.Tables(0).Rows.Count = 0 _
                        OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                GoTo L0
            End If
            For N = 0 To DataSet1.Tables(0).Rows.Count - 1
                SI = 4
                lwd = DataSet1.Tables(0).Rows(N)(0)
                nd = inputs.endDia
                If Not (inputs.cbocoilprocess_1 = 1 AndAlso lwd < MinimumWireDia) Then
                    If Temp_UTS = 0 Then
                        UTS = inputs.txtMaterialStrength
                    Else
                        UTS = DataSet1.Tables(0).Rows(N)(Temp_UTS)
                    End If
                    If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                        PST = 0.5 * UTS / FS
                    ElseIf inputs.stdChoosen = 3 Then
                        PST = 0.45 * UTS / FS
                        If inputs.cbocoilprocess_1 = 1 Then
                            If PST > 600 Then
                                Continue For
                            End If
                        End If
                    ElseIf inputs.stdChoosen = 4 Then
                        If inputs.cbocoilprocess_1 = 1 Then
                            PST = 0.67 * (0.5 * UTS) / FS
                        Else
                            PST = 0.8 * (0.5 * UTS) / FS
                        End If
                    End If
                    While (SI <= SI_Var)
                        WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                        lsd = SI * lwd
                        If inputs.G_ST = 1 Then
                            If inputs.stdChoosen = 3 Then
                                FST = (0.135 - 0.00625 * lsd / lwd) * UTS
                            Else
                                If inputs.stdChoosen = 4 Then
                                    FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                                Else
                                    FST = (300 / SI) + 30
                                End If
                            End If
                            IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
                        Else
                            FST = 0
                            IT = 0
                        End If
                        DFmin = (Fmin - IT) * ST / (Fmax - Fmin)
                        If DFmin > 0.5 Then
                            DFmax = DFmin + ST
                            ln = (G * (lwd ^ 4) * DFmin) / (8 * (Fmin - IT) * (lsd ^ 3))
                            AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
                            SST = (8 * SI * FSD * WF) / (PI * lwd ^ 2)
                            If PST > AST And ln >= LN_Var Then
                                If inputs.G_ST = 1 Then
                                    CL = 1.03 * (ln + 1) * lwd
                                    ' Only this function sets PITCH for G_ST = 1, as CL spread
                                    ' over ln coils: 18.46/7.96 ≈ 2.32.
                                    PITCH = CL / ln
                                ElseIf inputs.G_ST = 2 Then
                                    PITCH = 0.35 * lsd
                                    CL = (PITCH * ln) + lwd
                                End If
                                ' getHookType must run inside the SI loop, after lsd is set for
                                ' this trial, because its Lval, Uval and HT are multiples of lsd −
                                ' lwd.
                                Call getHookType(inputs)
                                If inputs.G_DSD = 1 Then
                                    Select Case HK
                                        ' For hook types 0–3 and 5, if even the upper edge Uval
                                        ' leaves PL_cal below PL, the search moves to the next
                                        ' wire. Otherwise the lower edge Lval is tried; if it
                                        ' fits, the spare length is added and the total halved per
                                        ' hook. With lsd − lwd = 14, type 0, CL 18.46, DFmin 7.76
                                        ' and PL 45: PL_cal 49, then 42, so HT = (15.4 + 3)/2 =
                                        ' 9.2. If Lval does not fit, the design is flagged.
                                        Case 0, 1, 2, 3, 5
                                            PL_cal = RegionalObj1.FormatNumber(CL + DFmin + Uval, "0")
                                            If PL_cal < PL Then
                                                Exit While
                                            ElseIf PL_cal >= PL Then
                                                HT = Lval
                                                PL_cal = RegionalObj1.FormatNumber(CL + DFmin + HT, "0")
                                                If PL_cal <= PL Then
                                                    HT = Lval + (PL - PL_cal)
                                                    HT = HT / 2
                                                    GoTo L2
                                                Else
                                                    Flag_check = 1
                                                    GoTo L2
                                                End If
                                            End If
                                        ' Eye type 4 needs the leftover PL − CL − DFmin strictly
                                        ' between Lval = 2.4·(lsd − lwd) and Uval = 30·lwd. Then
                                        ' HT is set to 1.2·(lsd − lwd) and the search stops. A
                                        ' leftover equal to Lval, or outside the range, falls
                                        ' through to the next SI.
                                        Case 4
                                            HT_cal = RegionalObj1.FormatNumber(PL - CL - DFmin, "0")
                                            If HT_cal >= Lval Then
                                                If HT_cal <= Lval Then
                                                ElseIf HT_cal > Lval Then
                                                    If HT_cal < Uval Then
                                                        HT = 1.2 * (lsd - lwd)
                                                        GoTo L2
                                                    End If
                                                End If
                                            End If
                                        ' Any other index gives getHookType nothing to set, so
                                        ' every SI is skipped through L1.
                                        Case Else
                                            GoTo L1
                                    End Select
                                ElseIf inputs.G_DSD = 2 Then
                                    ' The G_DSD 2 and 3 branches repeat the same hook logic. They
                                    ' run only when the inside diameter lsd − lwd is at least
                                    ' Guide_txtmininsidedia, or the outside diameter lsd + lwd is
                                    ' at most Guide_txtmaxouterdia.
                                    If lsd >= inputs.Guide_txtmininsidedia + lwd Then
                                        Select Case HK
                                            Case 0, 1, 2, 3, 5
                                                PL_cal = RegionalObj1.FormatNumber(CL + DFmin + Uval, "0")
                                                If PL_cal < PL Then
                                                    Exit While
                                                ElseIf PL_cal >= PL Then
                                                    HT = Lval
                                                    PL_cal = RegionalObj1.FormatNumber(CL + DFmin + HT, "0")
                                                    If PL_cal <= PL Then
                                                        HT = Lval + (PL - PL_cal)
                                                        HT = HT / 2
                                                        GoTo L2
                                                    Else
                                                        Flag_check = 1
                                                        GoTo L2
                                                    End If
                                                End If
                                            Case 4
                                                HT_cal = RegionalObj1.FormatNumber(PL - CL - DFmin, "0")
                                                If HT_cal >= Lval Then
                                                    If HT_cal <= Lval Then
                                                    ElseIf HT_cal > Lval Then
                                                        If HT_cal < Uval Then
                                                            HT = 1.2 * (lsd - lwd)
                                                            GoTo L2
                                                        End If
                                                    End If
                                                End If
                                            Case Else
                                                GoTo L1
                                        End Select
                                    ElseIf lsd < inputs.Guide_txtmininsidedia + lwd Then
                                    End If
                                ElseIf inputs.G_DSD = 3 Then
                                    If lsd <= inputs.Guide_txtmaxouterdia - lwd Then
                                        Select Case HK
                                            Case 0, 1, 2, 3, 5
                                                PL_cal = RegionalObj1.FormatNumber(CL + DFmin + Uval, "0")
                                                If PL_cal < PL Then
                                                    Exit While
                                                ElseIf PL_cal >= PL Then
                                                    HT = Lval
                                                    PL_cal = RegionalObj1.FormatNumber(CL + DFmin + HT, "0")
                                                    If PL_cal <= PL Then
                                                        HT = Lval + (PL - PL_cal)
                                                        HT = HT / 2
                                                        GoTo L2
                                                    Else
                                                        Flag_check = 1
                                                        GoTo L2
                                                    End If
                                                End If
                                            Case 4
                                                HT_cal = RegionalObj1.FormatNumber(PL - CL - DFmin, "0")
                                                If HT_cal >= Lval Then
                                                    If HT_cal <= Lval Then
                                                    ElseIf HT_cal > Lval Then
                                                        If HT_cal < Uval Then
                                                            HT = 1.2 * (lsd - lwd)
                                                            GoTo L2
                                                        End If
                                                    End If
                                                End If
                                            Case Else
                                                GoTo L1
                                        End Select
                                    ElseIf lsd > inputs.Guide_txtmaxouterdia - lwd Then
                                    End If
                                End If
                            Else
                                ' As in D1_M1, a failed stress or coil test moves to the next
                                ' wire; at the last wire it sets W_Cnt to nd and goes to the
                                ' checks.
                                If lwd = nd Then
                                    W_Cnt = nd
                                    GoTo L2
                                Else
                                    Exit While
                                End If
                            End If
                        End If
L1:                     If SI > SI_Var Then
                            Exit While
                        Else
                            SI += 0.1
                        End If
                    End While
                End If
            Next
            If W_Cnt >= nd Then Exit While Else W_Cnt = W_Cnt + 1
        End While
L2:
        FailureString = "" : FailureNumber = 0
        If PST < AST Then
            Flag_check = 1
            FailureNumber = 1
            FailureString = FailureString & FailureNumber & "##"
        End If
        If W_Cnt >= nd Then
            Flag_check = 1
            FailureNumber = 2
            FailureString = FailureString & FailureNumber & "##"
        End If
        If DFmin < 0 Then
            Flag_check = 1
            FailureNumber = 3
            FailureString = FailureString & FailureNumber & "##"
        End If
        If ln < LN_Var Then
            Flag_check = 1
            FailureNumber = 4
            FailureString = FailureString & FailureNumber & "##"
        End If
        ' Failure 9, checked only in this search: a negative HT.
        If HT < 0 Then
            Flag_check = 1
            FailureNumber = 9
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PST > AST And W_Cnt < nd Then
            If inputs.cbocoilprocess_1 = 1 Then
                If inputs.stdChoosen = 3 Then
                    If PST > 600 Then
                        Flag_check = 1
                        FailureNumber = 5
                        FailureString = FailureString & FailureNumber & "##"
                    End If
                End If
            End If
        End If
        If lsd + lwd > OD_Var Then
            Flag_check = 1
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PL - DFmin > UL_Var Then
            Flag_check = 1
            FailureNumber = 7
            FailureString = FailureString & FailureNumber & "##"
        End If
        If SI > SI_Var Then
            Flag_check = 1
            FailureNumber = 8
            FailureString = FailureString & FailureNumber & "##"
        End If
        results.FailureString = FailureString
        ' CalIndex 2 makes GetOutputsAll report HT as the hook height.
        results = GetOutputsAll(2, results)
        Return results
L0:
    End Function
    ''' <summary>
    ''' Sets HK from cboHookTypeListIndex. For that type it also sets the band Lval–Uval of hook
    ''' space in multiples of lsd − lwd (or lwd), and HT as a quarter of Lval + Uval, half the
    ''' band's middle, for one hook. With lsd − lwd = 14, type 0 gives 15.4–22.4 and HT 9.45; type 1
    ''' gives 22.4–30.8 and HT 13.3. An index outside 0 to 5 leaves Lval, Uval and HT as they were.
    ''' </summary>
    Private Sub getHookType(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs)
        On Error GoTo L0
        HK = inputs.cboHookTypeListIndex
        Select Case HK
            Case 0 '"Open loop, one plane, full loop"
                Lval = RegionalObj1.FormatNumber(1.1 * (lsd - lwd), "0.00")
                Uval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                HT = (Lval + Uval) / 4
            Case 1 '"Open loop, one plane, half loop"
                Lval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                Uval = RegionalObj1.FormatNumber(2.2 * (lsd - lwd), "0.00")
                HT = (Lval + Uval) / 4
            Case 2 '"Closed loop"
                Lval = RegionalObj1.FormatNumber(1.98 * (lsd - lwd), "0.00")
                Uval = RegionalObj1.FormatNumber(2.02 * (lsd - lwd), "0.00")
                HT = (Lval + Uval) / 4
            Case 3 '"Open loop, Two planes"
                Lval = RegionalObj1.FormatNumber(2.1 * (lsd - lwd), "0.00")
                Uval = RegionalObj1.FormatNumber(2.4 * (lsd - lwd), "0.00")
                HT = (Lval + Uval) / 4
            ' Eye type 4 uses a band from 2.4·(lsd − lwd) up to 30·lwd, so with lwd 2 the top is
            ' 60.
            Case 4 '"No hook.( Eye Type.)"
                Lval = RegionalObj1.FormatNumber(2.4 * (lsd - lwd), "0.00")
                Uval = RegionalObj1.FormatNumber(30 * lwd, "0.00")
                HT = (Lval + Uval) / 4
            ' Type 5 takes its lower edge as 2·lwd without formatting, and its upper edge equals
            ' the lower edge of type 0.
            Case 5 '"Closed Loop 1/2"
                Lval = 2 * lwd
                Uval = RegionalObj1.FormatNumber(1.1 * (lsd - lwd), "0.00")
                HT = (Lval + Uval) / 4
        End Select
L0:
    End Sub
#End Region
#End Region

#Region "Stand alone mode"

#Region "Calculate Deflection."
    ''' <summary>
    ''' Diameters come from G_DI, and the first wire whose stress passes is kept. The stroke ST is
    ''' then raised from 0 in steps of 0.01 until the G_DSD rule is met with a coil count above
    ''' LN_Var and at least 4.5, or until ST reaches 500. ST starts at 0 because clear_all_results
    ''' zeroed it and G_IAD is not used here.
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D1_M3_A1_Deflection(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs
        Fmin = inputs.txtminimumforce : Fmax = inputs.txtmaximumforce : G = inputs.txtmodulus : FS = inputs.cbosafety
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        nd = inputs.endDia
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        While (W_Cnt <= nd)
            If DataSet1.Tables(0).Rows.Count = 0 _
              OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                GoTo L0
            End If
            For N = 0 To DataSet1.Tables(0).Rows.Count - 1
                lwd = DataSet1.Tables(0).Rows(N)(0)
                nd = inputs.endDia
                If Not (inputs.cbocoilprocess_1 = 1 AndAlso lwd < MinimumWireDia) Then
                    If Temp_UTS = 0 Then
                        UTS = inputs.txtMaterialStrength
                    Else
                        UTS = DataSet1.Tables(0).Rows(N)(Temp_UTS)
                    End If
                    If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                        PST = 0.5 * UTS / FS
                    ElseIf inputs.stdChoosen = 3 Then
                        PST = 0.45 * UTS / FS
                        If inputs.cbocoilprocess_1 = 1 Then
                            If PST > 600 Then
                                Continue For
                            End If
                        End If
                    ElseIf inputs.stdChoosen = 4 Then
                        If inputs.cbocoilprocess_1 = 1 Then
                            PST = 0.67 * (0.5 * UTS) / FS
                        Else
                            PST = 0.8 * (0.5 * UTS) / FS
                        End If
                    End If
                    ' G_DI says which diameter is given; the other two follow from lsd ± lwd. With
                    ' OD 20 and lwd 2 this gives lsd 18, ID 16, and SI 9 below.
                    If inputs.G_DI = 1 Then
                        OD = inputs.txtod
                        lsd = OD - lwd
                        ID = lsd - lwd
                    ElseIf inputs.G_DI = 2 Then
                        MD = inputs.txtmd
                        lsd = MD
                        OD = lsd + lwd
                        ID = lsd - lwd
                    ElseIf inputs.G_DI = 3 Then
                        ID = inputs.txtid
                        lsd = ID + lwd
                        OD = lsd + lwd
                    End If
                    ' These outputs are set for each wire that reaches here, so after the loop
                    ' they hold the chosen or the last wire's values. Negative values raise
                    ' failures 10 to 12.
                    results.txtod = OD
                    results.txtmd = lsd
                    results.txtid = ID
                    ' SI is now fixed by the given diameter rather than searched: a thin wire
                    ' gives a large SI and a thick one a small SI. lsd equal to lwd makes WF
                    ' infinite.
                    SI = lsd / lwd
                    WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                    AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
                    ' Wires are tried in table order and the first that passes is kept. At the
                    ' last wire (equal to endDia), a failure is flagged and the stroke search is
                    ' skipped.
                    If PST > AST Then
                        GoTo L1
                    Else
                        If lwd = nd Then
                            Flag_check = 1
                            GoTo L5
                        End If
                    End If
                End If
            Next
            If W_Cnt >= nd Then Exit While Else W_Cnt = W_Cnt + 1
        End While
' GoTo L4 enters the stroke loop at its test, so the first trial uses ST as it stands.
L1:
        GoTo L4
L2:
        ' The stroke loop body recomputes initial tension, DFmin and ln for each ST. ln grows in
        ' proportion to ST, as G·lwd⁴·ST/(8·lsd³·(Fmax − Fmin)). With lwd 2, lsd 16, G 81500 and a
        ' force change of 100 it is 0.398·ST, so ln passes 4.5 near ST = 11.3 before its
        ' one-decimal formatting.
        If inputs.G_ST = 1 Then
            If inputs.stdChoosen = 3 Then
                FST = (0.135 - 0.00625 * lsd / lwd) * UTS
            Else
                If inputs.stdChoosen = 4 Then
                    FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                Else
                    FST = (300 / SI) + 30
                End If
            End If
            IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
        Else
            FST = 0
            IT = 0
        End If
        DFmin = (Fmin - IT) * ST / (Fmax - Fmin)
        DFmax = DFmin + ST
        ln = (G * (lwd ^ 4) * DFmin) / (8 * (Fmin - IT) * (lsd ^ 3))
        ' ln is kept as the formatted value, so the limit tests and CL below use it.
        ln = RegionalObj1.FormatNumber(ln, "0.0")
        ' At or below LN_Var nothing happens and ST is increased. The same holds for any G_DSD
        ' other than 2 or 3, which therefore runs ST up to 500.
        If ln <= LN_Var Then
        ElseIf ln > LN_Var Then
            If inputs.G_DSD = 2 Then
                ' G_DSD = 2: strokes below txtminDeflection are passed over.
                If ST >= inputs.txtminDeflection Then
                    If ST < inputs.txtminDeflection Then
                    ElseIf ST >= inputs.txtminDeflection Then
                        If inputs.G_ST = 1 Then
                            CL = 1.03 * (ln + 1) * lwd
                        ElseIf inputs.G_ST = 2 Then
                            PITCH = 0.35 * lsd
                            CL = (PITCH * ln) + lwd
                        End If
                        ' The first stroke with ln of at least 4.5 ends the search, with hook
                        ' allowance lsd − lwd per hook and hook type 1. PL_cal, not PL, carries
                        ' the resulting preload length to GetOutputsAll.
                        If ln >= 4.5 Then
                            HT = (lsd - lwd)
                            PL_cal = (CL + DFmin) + (2 * HT)
                            results.cboHookType = 1
                            GoTo L5
                        End If
                    End If
                End If
            ElseIf inputs.G_DSD = 3 Then
                ' G_DSD = 3: as soon as ST passes txtmaxDeflection the design is flagged and the
                ' search stops, so a coil count of 4.5 must be reached first.
                If ST > inputs.txtmaxDeflection Then
                    Flag_check = 1
                    GoTo L5
                ElseIf ST <= inputs.txtmaxDeflection Then
                    If inputs.G_ST = 1 Then
                        CL = 1.03 * (ln + 1) * lwd
                    ElseIf inputs.G_ST = 2 Then
                        PITCH = 0.35 * lsd
                        CL = (PITCH * ln) + lwd
                    End If
                    If ln >= 4.5 Then
                        HT = (lsd - lwd)
                        PL_cal = (CL + DFmin) + (2 * HT)
                        results.cboHookType = 1
                        GoTo L5
                    End If
                End If
            End If
        End If
' L3 steps the stroke by 0.01, up to 50 000 trials before the limit of 500.
L3:
        ST = ST + 0.01
L4:
        If ST < 500 Then
            GoTo L2
        End If
L5:
        ' SC uses the final ST. If the wire search failed, ST is still 0, so SC is infinite or
        ' undefined and is reported as 0.
        SC = (Fmax - Fmin) / ST
        FailureString = "" : FailureNumber = 0
        ' Failures 10 to 12 cover a given diameter too small for the wire: for example, OD 3 with
        ' lwd 4 gives lsd −1 and negative sizes.
        If results.txtmd < 0 Then
            Flag_check = 1
            FailureNumber = 10
            FailureString = FailureString & FailureNumber & "##"
        End If
        If results.txtid < 0 Then
            Flag_check = 1
            FailureNumber = 11
            FailureString = FailureString & FailureNumber & "##"
        End If
        If results.txtod < 0 Then
            Flag_check = 1
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
        End If
        ' The stress, exhaustion, preload and coil checks are made only for G_DSD 2 and 3. G_DSD 3
        ' also reports failure 13 when the stroke passed txtmaxDeflection.
        If inputs.G_DSD = 2 Then
            If PST < AST Then
                Flag_check = 1
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If
            If W_Cnt >= nd Then
                Flag_check = 1
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            End If
            If DFmin < 0 Then
                Flag_check = 1
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ln < LN_Var Then
                Flag_check = 1
                FailureNumber = 4
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST > AST And W_Cnt < nd Then
                If inputs.cbocoilprocess_1 = 1 Then
                    If inputs.stdChoosen = 3 Then
                        If PST > 600 Then
                            Flag_check = 1
                            FailureNumber = 5
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
        ElseIf inputs.G_DSD = 3 Then
            If PST < AST Then
                Flag_check = 1
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If
            If W_Cnt >= nd Then
                Flag_check = 1
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            End If
            If DFmin < 0 Then
                Flag_check = 1
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ln < LN_Var Then
                Flag_check = 1
                FailureNumber = 4
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ST > inputs.txtmaxDeflection Then
                Flag_check = 1
                FailureNumber = 13
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST > AST And W_Cnt < nd Then
                If inputs.cbocoilprocess_1 = 1 Then
                    If inputs.stdChoosen = 3 Then
                        If PST > 600 Then
                            Flag_check = 1
                            FailureNumber = 5
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
        End If
        If lsd + lwd > OD_Var Then
            Flag_check = 1
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PL - DFmin > UL_Var Then
            Flag_check = 1
            FailureNumber = 7
            FailureString = FailureString & FailureNumber & "##"
        End If
        If SI > SI_Var Then
            Flag_check = 1
            FailureNumber = 8
            FailureString = FailureString & FailureNumber & "##"
        End If
        results.FailureString = FailureString
        ' CalIndex 3 makes GetOutputsAll build the lengths from PL_cal.
        results = GetOutputsAll(3, results)
        Return results
L0:
    End Function
    ''' <summary>
    ''' Same wire choice as the A1 variant, but the stroke comes from G_IAD. For G_DSD = 1 the coil
    ''' count follows from that stroke, and the hook type comes from where PL falls: half-loop band
    ''' first, then full-loop band. Eye type 4 is assigned at L2 when PL lies above the last band
    ''' tried. Other G_DSD values leave DFmin, ln and CL at 0.
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D1_M3_A2_A3_Deflection(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs
        Fmin = inputs.txtminimumforce : Fmax = inputs.txtmaximumforce : G = inputs.txtmodulus : FS = inputs.cbosafety
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " & RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " & RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " & RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        nd = inputs.endDia
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        While (W_Cnt <= nd)
            If DataSet1.Tables(0).Rows.Count = 0 _
                OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                GoTo L0
            End If
            For N = 0 To DataSet1.Tables(0).Rows.Count - 1
                lwd = DataSet1.Tables(0).Rows(N)(0)
                nd = inputs.endDia
                If Not (inputs.cbocoilprocess_1 = 1 AndAlso lwd < MinimumWireDia) Then
                    If Temp_UTS = 0 Then
                        UTS = inputs.txtMaterialStrength
                    Else
                        UTS = DataSet1.Tables(0).Rows(N)(Temp_UTS)
                    End If
                    If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                        PST = 0.5 * UTS / FS
                    ElseIf inputs.stdChoosen = 3 Then
                        PST = 0.45 * UTS / FS
                        If inputs.cbocoilprocess_1 = 1 Then
                            If PST > 600 Then
                                Continue For
                            End If
                        End If
                    ElseIf inputs.stdChoosen = 4 Then
                        If inputs.cbocoilprocess_1 = 1 Then
                            PST = 0.67 * (0.5 * UTS) / FS
                        Else
                            PST = 0.8 * (0.5 * UTS) / FS
                        End If
                    End If
                    If inputs.G_DI = 1 Then
                        OD = inputs.txtod
                        lsd = OD - lwd
                        ID = lsd - lwd
                    ElseIf inputs.G_DI = 2 Then
                        MD = inputs.txtmd
                        lsd = MD
                        OD = lsd + lwd
                        ID = lsd - lwd
                    ElseIf inputs.G_DI = 3 Then
                        ID = inputs.txtid
                        lsd = ID + lwd
                        OD = lsd + lwd
                    End If
                    results.txtod = OD
                    results.txtmd = lsd
                    results.txtid = ID
                    SI = lsd / lwd
                    WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                    AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
                    If PST > AST Then
                        GoTo L1
                    Else
                        If lwd = nd Then
                            Flag_check = 1
                            ' A last-wire failure skips the length and hook steps, so their
                            ' outputs are derived from zeroed fields.
                            GoTo L2
                        End If
                    End If
                End If
            Next
            If W_Cnt >= nd Then Exit While Else W_Cnt = W_Cnt + 1
        End While
L1:
        ' G_IAD is applied only after the wire is chosen, so the stroke and lengths do not affect
        ' which wire is kept.
        If inputs.G_IAD = 1 Then
            ST = inputs.txtWorkStrk
            PL = inputs.txtfulllength - ST
            results.txtprelength = PL
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 2 Then
            ST = inputs.txtWorkStrk
            PL = inputs.txtprelength
            results.txtfulllength = PL + ST
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 3 Then
            PL = inputs.txtprelength
            ST = inputs.txtfulllength - PL
            results.txtWorkStrk = ST
            SC = (Fmax - Fmin) / ST
        End If
        If inputs.G_DSD = 1 Then
            If inputs.G_ST = 1 Then
                If inputs.stdChoosen = 3 Then
                    FST = (0.135 - 0.00625 * lsd / lwd) * UTS
                Else
                    If inputs.stdChoosen = 4 Then
                        FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                    Else
                        FST = (300 / SI) + 30
                    End If
                End If
                IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
            Else
                FST = 0
                IT = 0
            End If
            DFmin = (Fmin - IT) * ST / (Fmax - Fmin)
            DFmax = DFmin + ST
            ln = (G * (lwd ^ 4) * DFmin) / (8 * (Fmin - IT) * (lsd ^ 3))
            ' ln is formatted as in the A1 variant.
            ln = RegionalObj1.FormatNumber(ln, "0.0")
            If inputs.G_ST = 1 Then
                CL = 1.03 * (ln + 1) * lwd
            ElseIf inputs.G_ST = 2 Then
                PITCH = 0.35 * lsd
                CL = (PITCH * ln) + lwd
            End If
            ' The half-loop band 1.6–2.2·(lsd − lwd) is tried first. With CL 18.46, DFmin 7.76 and
            ' lsd − lwd 14 it accepts PL from 48.62 to 57.02; PL 55 gives HT 14.39 per hook and
            ' type 1.
            Lval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
            Uval = RegionalObj1.FormatNumber(2.2 * (lsd - lwd), "0.00")
            PL_cal = CL + DFmin + Lval
            PL_2 = CL + DFmin + Uval
            If Not (PL_cal > PL) AndAlso (PL >= PL_cal And PL <= PL_2) Then
                HT = (PL - CL - DFmin) / 2
                results.cboHookType = 1
            Else
                ' Next comes the full-loop band 1.1–1.6·(lsd − lwd), 41.62 to 48.62 in the
                ' example, where PL 45 gives type 0 with HT 9.39. A PL below the band flags the
                ' design. A PL above it keeps the HT computed here and is marked type 4 at L2.
                Lval = RegionalObj1.FormatNumber(1.1 * (lsd - lwd), "0.00")
                Uval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                PL_cal = CL + DFmin + Lval
                PL_2 = CL + DFmin + Uval
                HT = (PL - CL - DFmin) / 2
                If PL_cal > PL Then
                    Flag_check = 1
                ElseIf PL >= PL_cal And PL <= PL_2 Then
                    results.cboHookType = 0
                End If
            End If
        End If
L2:
        FailureString = "" : FailureNumber = 0
        If results.txtmd < 0 Then
            Flag_check = 1
            FailureNumber = 10
            FailureString = FailureString & FailureNumber & "##"
        End If
        If results.txtid < 0 Then
            Flag_check = 1
            FailureNumber = 11
            FailureString = FailureString & FailureNumber & "##"
        End If
        If results.txtod < 0 Then
            Flag_check = 1
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
        End If
        ' PL_2 is the upper edge of the last band tried, so PL 60 in the example (above 48.62)
        ' gets type 4 with HT (60 − 26.22)/2 = 16.89. When the half-loop band matched, PL is
        ' within that band's PL_2 and nothing changes.
        If inputs.G_DSD = 1 Then
            If PL > PL_2 Then
                HT = (PL - CL - DFmin) / 2
                results.cboHookType = 4
            End If
        End If
        If PST < AST Then
            Flag_check = 1
            FailureNumber = 1
            FailureString = FailureString & FailureNumber & "##"
        End If
        If W_Cnt >= nd Then
            Flag_check = 1
            FailureNumber = 2
            FailureString = FailureString & FailureNumber & "##"
        End If
        If DFmin < 0 Then
            Flag_check = 1
            FailureNumber = 3
            FailureString = FailureString & FailureNumber & "##"
        End If
        If ln < LN_Var Then
            Flag_check = 1
            FailureNumber = 4
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PST > AST And W_Cnt < nd Then
            If inputs.cbocoilprocess_1 = 1 Then
                If inputs.stdChoosen = 3 Then
                    If PST > 600 Then
                        Flag_check = 1
                        FailureNumber = 5
                        FailureString = FailureString & FailureNumber & "##"
                    End If
                End If
            End If
        End If
        If lsd + lwd > OD_Var Then
            Flag_check = 1
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PL - DFmin > UL_Var Then
            Flag_check = 1
            FailureNumber = 7
            FailureString = FailureString & FailureNumber & "##"
        End If
        If SI > SI_Var Then
            Flag_check = 1
            FailureNumber = 8
            FailureString = FailureString & FailureNumber & "##"
        End If
        results.FailureString = FailureString
        ' CalIndex 4 takes the lengths from PL and the hook height from HT.
        results = GetOutputsAll(4, results)
        Return results
L0:
    End Function
#End Region

#Region "Calculate pre-load"
    ''' <summary>
    ''' Like the A1 deflection search, but the hook type comes from getHookType and the preload
    ''' length is the result. Once ln reaches 4.5 under the G_DSD rule, PL is set to coils plus
    ''' preload deflection plus two hook allowances HT. The reported hook height is HT, or 1.2·txtid
    ''' for eye type 4.
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D1_M4_A1_Deflection(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs, mHookHeight As Double
        Fmin = inputs.txtminimumforce : Fmax = inputs.txtmaximumforce : G = inputs.txtmodulus : FS = inputs.cbosafety
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        nd = inputs.endDia
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        While (W_Cnt <= nd)
            If DataSet1.Tables(0).Rows.Count = 0 _
                OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                GoTo L0
            End If
            For N = 0 To DataSet1.Tables(0).Rows.Count - 1
                lwd = DataSet1.Tables(0).Rows(N)(0)
                nd = inputs.endDia
                If Not (inputs.cbocoilprocess_1 = 1 AndAlso lwd < MinimumWireDia) Then
                    If Temp_UTS = 0 Then
                        UTS = inputs.txtMaterialStrength
                    Else
                        UTS = DataSet1.Tables(0).Rows(N)(Temp_UTS)
                    End If
                    If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                        PST = 0.5 * UTS / FS
                    ElseIf inputs.stdChoosen = 3 Then
                        PST = 0.45 * UTS / FS
                        If inputs.cbocoilprocess_1 = 1 Then
                            If PST > 600 Then
                                Continue For
                            End If
                        End If
                    ElseIf inputs.stdChoosen = 4 Then
                        If inputs.cbocoilprocess_1 = 1 Then
                            PST = 0.67 * (0.5 * UTS) / FS
                        Else
                            PST = 0.8 * (0.5 * UTS) / FS
                        End If
                    End If
                    If inputs.G_DI = 1 Then
                        OD = inputs.txtod
                        lsd = OD - lwd
                        ID = lsd - lwd
                    ElseIf inputs.G_DI = 2 Then
                        MD = inputs.txtmd
                        lsd = MD
                        OD = lsd + lwd
                        ID = lsd - lwd
                    ElseIf inputs.G_DI = 3 Then
                        ID = inputs.txtid
                        lsd = ID + lwd
                        OD = lsd + lwd
                    End If
                    results.txtod = OD
                    results.txtmd = lsd
                    results.txtid = ID
                    SI = lsd / lwd
                    WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                    AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
                    If PST > AST Then
                        GoTo L1
                    Else
                        If lwd = nd Then
                            Flag_check = 1
                            GoTo L5
                        End If
                    End If
                End If
            Next
            If W_Cnt >= nd Then Exit While Else W_Cnt = W_Cnt + 1
        End While
L1:
        ' getHookType runs once, after the wire is fixed, so HT is a quarter of the type's band
        ' sum for this lsd and lwd.
        Call getHookType(inputs)
        ' The stroke search starts at 1 here, not 0.
        ST = 1
        GoTo L4
L2:
        If inputs.G_ST = 1 Then
            If inputs.stdChoosen = 3 Then
                FST = (0.135 - 0.00625 * lsd / lwd) * UTS
            Else
                If inputs.stdChoosen = 4 Then
                    FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                Else
                    FST = (300 / SI) + 30
                End If
            End If
            IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
        Else
            FST = 0
            IT = 0
        End If
        DFmin = (Fmin - IT) * ST / (Fmax - Fmin)
        DFmax = DFmin + ST
        ln = (G * (lwd ^ 4) * DFmin) / (8 * (Fmin - IT) * (lsd ^ 3))
        ln = RegionalObj1.FormatNumber(ln, "0.0")
        If ln <= LN_Var Then
        ElseIf ln > LN_Var Then
            If inputs.G_DSD = 2 Then
                If ST >= inputs.txtminDeflection Then
                    If ST < inputs.txtminDeflection Then
                    ElseIf ST >= inputs.txtminDeflection Then
                        If inputs.G_ST = 1 Then
                            CL = 1.03 * (ln + 1) * lwd
                        ElseIf inputs.G_ST = 2 Then
                            PITCH = 0.35 * lsd
                            CL = (PITCH * ln) + lwd
                        End If
                        If ln >= 4.5 Then
                            Select Case HK
                                Case 0, 1, 2, 3, 5
                                    ' PL = CL + DFmin + 2·HT: with CL 18.46, DFmin 7.76 and type 0
                                    ' HT 9.45 that is 45.12.
                                    PL = (CL + DFmin) + (2 * HT)
                                    mHookHeight = HT
                                    GoTo L5
                                Case 4
                                    ' For the eye type the reported height is 1.2·txtid, taken
                                    ' from the input even when G_DI gave OD or MD; PL still uses
                                    ' HT.
                                    mHookHeight = 1.2 * inputs.txtid
                                    PL = (CL + DFmin) + (2 * HT)
                                    GoTo L5
                                Case Else
                                    GoTo L5
                            End Select
                        End If
                    End If
                End If
            ElseIf inputs.G_DSD = 3 Then
                If ST > inputs.txtmaxDeflection Then
                    Flag_check = 1
                    GoTo L5
                ElseIf ST <= inputs.txtmaxDeflection Then
                    If inputs.G_ST = 1 Then
                        CL = 1.03 * (ln + 1) * lwd
                    ElseIf inputs.G_ST = 2 Then
                        PITCH = 0.35 * lsd
                        CL = (PITCH * ln) + lwd
                    End If
                    If ln >= 4.5 Then
                        Select Case HK
                            Case 0, 1, 2, 3, 5
                                PL = (CL + DFmin) + (2 * HT)
                                mHookHeight = HT
                                GoTo L5
                            Case 4
                                mHookHeight = 1.2 * inputs.txtid
                                PL = (CL + DFmin) + (2 * HT)
                                GoTo L5
                            Case Else
                                GoTo L5
                        End Select
                    End If
                End If
            End If
        End If
L3:
        ST = ST + 0.01
L4:
        If ST < 500 Then GoTo L2
L5:
        SC = (Fmax - Fmin) / ST
        FailureString = "" : FailureNumber = 0
        If results.txtmd < 0 Then
            Flag_check = 1
            FailureNumber = 10
            FailureString = FailureString & FailureNumber & "##"
        End If
        If results.txtid < 0 Then
            Flag_check = 1
            FailureNumber = 11
            FailureString = FailureString & FailureNumber & "##"
        End If
        If results.txtod < 0 Then
            Flag_check = 1
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
        End If
        If inputs.G_DSD = 2 Then
            If PST < AST Then
                Flag_check = 1
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If
            If W_Cnt >= nd Then
                Flag_check = 1
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            End If
            If DFmin < 0 Then
                Flag_check = 1
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ln < LN_Var Then
                Flag_check = 1
                FailureNumber = 4
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST > AST And W_Cnt < nd Then
                If inputs.cbocoilprocess_1 = 1 Then
                    If inputs.stdChoosen = 3 Then
                        If PST > 600 Then
                            Flag_check = 1
                            FailureNumber = 5
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
        ElseIf inputs.G_DSD = 3 Then
            If PST < AST Then
                Flag_check = 1
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If
            If W_Cnt >= nd Then
                Flag_check = 1
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            End If
            If DFmin < 0 Then
                Flag_check = 1
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ln < LN_Var Then
                Flag_check = 1
                FailureNumber = 4
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ST > inputs.txtmaxDeflection Then
                Flag_check = 1
                FailureNumber = 13
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST > AST And W_Cnt < nd Then
                If inputs.cbocoilprocess_1 = 1 Then
                    If inputs.stdChoosen = 3 Then
                        If PST > 600 Then
                            Flag_check = 1
                            FailureNumber = 5
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
        End If
        If lsd + lwd > OD_Var Then
            Flag_check = 1
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PL - DFmin > UL_Var Then
            Flag_check = 1
            FailureNumber = 7
            FailureString = FailureString & FailureNumber & "##"
        End If
        If SI > SI_Var Then
            Flag_check = 1
            FailureNumber = 8
            FailureString = FailureString & FailureNumber & "##"
        End If
        results.FailureString = FailureString
        ' mHookHeight goes to GetOutputsAll through an Integer parameter, so it arrives as a whole
        ' number: 9.45 becomes 9.
        results = GetOutputsAll(5, results, mHookHeight)
        Return results
L0:
    End Function
    ''' <summary>
    ''' Diameters come from G_DI, stroke and lengths from G_IAD. The given stroke is held in
    ''' mHookHeight as the target while ST is swept from 1 in steps of 0.01. For G_DSD = 1 a trial
    ''' stops early once coils, preload deflection and hooks no longer fit in PL; if no trial stops,
    ''' ST ends at the given stroke.
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D1_M4_A2_A3_Deflection(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs, mHookHeight As Double
        Fmin = inputs.txtminimumforce : Fmax = inputs.txtmaximumforce : G = inputs.txtmodulus : FS = inputs.cbosafety
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        nd = inputs.endDia
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        While (W_Cnt <= nd)
            If DataSet1.Tables(0).Rows.Count = 0 _
                OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(0)) OrElse IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS)) Then
                GoTo L0
            End If
            For N = 0 To DataSet1.Tables(0).Rows.Count - 1
                lwd = DataSet1.Tables(0).Rows(N)(0)
                nd = inputs.endDia
                If Not (inputs.cbocoilprocess_1 = 1 AndAlso lwd < MinimumWireDia) Then
                    If Temp_UTS = 0 Then
                        UTS = inputs.txtMaterialStrength
                    Else
                        UTS = DataSet1.Tables(0).Rows(N)(Temp_UTS)
                    End If
                    If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                        PST = 0.5 * UTS / FS
                    ElseIf inputs.stdChoosen = 3 Then
                        PST = 0.45 * UTS / FS
                        If inputs.cbocoilprocess_1 = 1 Then
                            If PST > 600 Then
                                Continue For
                            End If
                        End If
                    ElseIf inputs.stdChoosen = 4 Then
                        If inputs.cbocoilprocess_1 = 1 Then
                            PST = 0.67 * (0.5 * UTS) / FS
                        Else
                            PST = 0.8 * (0.5 * UTS) / FS
                        End If
                    End If
                    If inputs.G_DI = 1 Then
                        OD = inputs.txtod
                        lsd = OD - lwd
                        ID = lsd - lwd
                    ElseIf inputs.G_DI = 2 Then
                        MD = inputs.txtmd
                        lsd = MD
                        OD = lsd + lwd
                        ID = lsd - lwd
                    ElseIf inputs.G_DI = 3 Then
                        ID = inputs.txtid
                        lsd = ID + lwd
                        OD = lsd + lwd
                    End If
                    results.txtod = OD
                    results.txtmd = lsd
                    results.txtid = ID
                    SI = lsd / lwd
                    WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                    AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
                    If PST > AST Then
                        GoTo L1
                    Else
                        If lwd = nd Then
                            Flag_check = 1
                            GoTo L5
                        End If
                    End If
                End If
            Next
            If W_Cnt >= nd Then Exit While Else W_Cnt = W_Cnt + 1
        End While
L1:
        ' HK, Lval, Uval and HT are fixed here for the chosen wire before the sweep.
        Call getHookType(inputs)
        If inputs.G_IAD = 1 Then
            ST = inputs.txtWorkStrk
            PL = inputs.txtfulllength - ST
            results.txtprelength = PL
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 2 Then
            ST = inputs.txtWorkStrk
            PL = inputs.txtprelength
            results.txtfulllength = PL + ST
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 3 Then
            PL = inputs.txtprelength
            ST = inputs.txtfulllength - PL
            results.txtWorkStrk = ST
            SC = (Fmax - Fmin) / ST
        End If
        ' mHookHeight stores the stroke from G_IAD; ST then becomes the trial value.
        mHookHeight = ST
        ST = 1
        GoTo L4
L2:
        If inputs.G_ST = 1 Then
            If inputs.stdChoosen = 3 Then
                FST = (0.135 - 0.00625 * lsd / lwd) * UTS
            Else
                If inputs.stdChoosen = 4 Then
                    FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                Else
                    FST = (300 / SI) + 30
                End If
            End If
            IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
        Else
            FST = 0
            IT = 0
        End If
        ' DFmin and ln are computed as in the other searches, so ln again grows in proportion to
        ' ST.
        DFmin = (Fmin - IT) * ST / (Fmax - Fmin)
        DFmax = DFmin + ST
        ln = (G * (lwd ^ 4) * DFmin) / (8 * (Fmin - IT) * (lsd ^ 3))
        ln = RegionalObj1.FormatNumber(ln, "0.0")
        If ln <= LN_Var Then
        ElseIf ln > LN_Var Then
            If inputs.G_DSD = 1 Then
                If inputs.G_ST = 1 Then
                    CL = 1.03 * (ln + 1) * lwd
                ElseIf inputs.G_ST = 2 Then
                    PITCH = 0.35 * lsd
                    CL = (PITCH * ln) + lwd
                End If
                ' Coil counts of 3 and above are tested here (4.5 in the A1 variants).
                If ln >= 3 Then
                    Select Case HK
                        Case 0, 1, 2, 3, 5
                            ' The first stroke that makes CL + DFmin + 2·HT exceed PL ends the
                            ' sweep with that ST. Both CL and DFmin grow with ST, so earlier
                            ' strokes fit and later ones would not.
                            PL_cal = CL + DFmin + 2 * HT
                            If PL_cal > PL Then
                                GoTo L5
                            End If
                        Case 4
                            ' The eyes, 1.2·ID each, take what the coils and the preload
                            ' deflection leave of PL: as for the hooks above, the search stops at
                            ' the first stroke that leaves them less than Lval = 2.4·ID.
                            HT_cal = RegionalObj1.FormatNumber(PL - CL - DFmin, "0")
                            HT = 1.2 * (lsd - lwd)
                            If HT_cal < Lval Then GoTo L5
                    End Select
                End If
            End If
        End If
L3:
        ST = ST + 0.01
L4:
        ' Strokes are tried from 1 upward until ST reaches the given stroke, which a spring that
        ' fits keeps.
        If mHookHeight > ST Then GoTo L2
        ' No trial stopped, so the reported stroke is the given one.
        ST = mHookHeight
L5:
        SC = (Fmax - Fmin) / ST
        FailureString = "" : FailureNumber = 0
        If results.txtmd < 0 Then
            Flag_check = 1
            FailureNumber = 10
            FailureString = FailureString & FailureNumber & "##"
        End If
        If results.txtid < 0 Then
            Flag_check = 1
            FailureNumber = 11
            FailureString = FailureString & FailureNumber & "##"
        End If
        If results.txtod < 0 Then
            Flag_check = 1
            FailureNumber = 12
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PST < AST Then
            Flag_check = 1
            FailureNumber = 1
            FailureString = FailureString & FailureNumber & "##"
        End If
        If W_Cnt >= nd Then
            Flag_check = 1
            FailureNumber = 2
            FailureString = FailureString & FailureNumber & "##"
        End If
        If DFmin < 0 Then
            Flag_check = 1
            FailureNumber = 3
            FailureString = FailureString & FailureNumber & "##"
        End If
        If ln < LN_Var Then
            Flag_check = 1
            FailureNumber = 4
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PST > AST And W_Cnt < nd Then
            If inputs.cbocoilprocess_1 = 1 Then
                If inputs.stdChoosen = 3 Then
                    If PST > 600 Then
                        Flag_check = 1
                        FailureNumber = 5
                        FailureString = FailureString & FailureNumber & "##"
                    End If
                End If
            End If
        End If
        If lsd + lwd > OD_Var Then
            Flag_check = 1
            FailureNumber = 6
            FailureString = FailureString & FailureNumber & "##"
        End If
        If PL - DFmin > UL_Var Then
            Flag_check = 1
            FailureNumber = 7
            FailureString = FailureString & FailureNumber & "##"
        End If
        If SI > SI_Var Then
            Flag_check = 1
            FailureNumber = 8
            FailureString = FailureString & FailureNumber & "##"
        End If
        results.FailureString = FailureString
        ' CalIndex 6 reports HT as the hook height, not mHookHeight.
        results = GetOutputsAll(6, results)
        Return results
L0:
    End Function
    ''' <summary>
    ''' Diameters come from G_DI, and the first wire passing the stress test is kept. The minimum
    ''' force Fmin is then swept from 1 upward in steps of 0.1 while it stays below Fmax. DFmin, ln
    ''' and so CL all grow with Fmin, so the first Fmin at which coils, preload deflection and two
    ''' hooks reach PL is the result. An empty or null wire table skips everything and returns the
    ''' default value.
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D1_M5(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs
        ' PL and ST set here are provisional; the Fmin loop recomputes them from G_IAD on every
        ' step.
        Fmin = inputs.txtminimumforce : Fmax = inputs.txtmaximumforce : G = inputs.txtmodulus : PL = inputs.txtprelength : FS = inputs.cbosafety
        If inputs.G_IAD = 1 Then
            ST = inputs.txtWorkStrk
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 2 Then
            ST = inputs.txtWorkStrk
            SC = (Fmax - Fmin) / ST
        ElseIf inputs.G_IAD = 3 Then
            ST = inputs.txtfulllength - inputs.txtprelength
            SC = (Fmax - Fmin) / ST
        End If
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        nd = inputs.endDia
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        If (DataSet1.Tables(0).Rows.Count <> 0 _
                AndAlso Not IsDBNull(DataSet1.Tables(0).Rows(0)(0)) _
                AndAlso Not IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS))) Then
            For i = 0 To DataSet1.Tables(0).Rows.Count - 1
                lwd = DataSet1.Tables(0).Rows(i)(0)
                nd = inputs.endDia
                If Not (inputs.cbocoilprocess_1 = 1 AndAlso lwd < MinimumWireDia) Then
                    If Temp_UTS = 0 Then
                        UTS = inputs.txtMaterialStrength
                    Else
                        UTS = DataSet1.Tables(0).Rows(i)(Temp_UTS)
                    End If
                    If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                        PST = 0.5 * UTS / FS
                    ElseIf inputs.stdChoosen = 3 Then
                        PST = 0.45 * UTS / FS
                        If inputs.cbocoilprocess_1 = 1 Then
                            If PST > 600 Then
                                Continue For
                            End If
                        End If
                    ElseIf inputs.stdChoosen = 4 Then
                        If inputs.cbocoilprocess_1 = 1 Then
                            PST = 0.67 * (0.5 * UTS) / FS
                        Else
                            PST = 0.8 * (0.5 * UTS) / FS
                        End If
                    End If
                    If inputs.G_DI = 1 Then
                        lsd = inputs.txtod - lwd
                    ElseIf inputs.G_DI = 2 Then
                        lsd = inputs.txtmd
                    ElseIf inputs.G_DI = 3 Then
                        lsd = inputs.txtid + lwd
                    End If
                    results.txtod = lsd + lwd
                    results.txtmd = lsd
                    results.txtid = lsd - lwd
                    SI = lsd / lwd
                    WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                    AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
                    SST = (8 * SI * FSD * WF) / (PI * lwd ^ 2)
                    ' Unlike the other diameter-given variants, the first passing wire ends the
                    ' For loop and the code below continues directly.
                    If PST > AST Then
                        Exit For
                    Else
                        ' At the last wire W_Cnt is set to nd, so failure 2 is reported, with
                        ' failure 1 too when PST is below AST.
                        If lwd = nd Then
                            W_Cnt = nd
                            Flag_check = 1
                            GoTo L2
                        End If
                    End If
                End If
            Next
            ' getHookType runs once for the chosen wire; the Fmin loop uses its HK, HT, Lval and
            ' Uval.
            Call getHookType(inputs)
            Dim PH As Double
            PH = HT
            Fmin = 1
            ' Fmin starts at 1 whatever the input said. If no step stops the loop, Fmin ends
            ' within 0.1 above Fmax and the last trial's values are reported.
            Do While Fmin < Fmax
                If inputs.G_IAD = 1 Then
                    ST = inputs.txtWorkStrk
                    PL = inputs.txtfulllength - ST
                    results.txtprelength = PL
                    SC = (Fmax - Fmin) / ST
                ElseIf inputs.G_IAD = 2 Then
                    ST = inputs.txtWorkStrk
                    PL = inputs.txtprelength
                    results.txtfulllength = PL + ST
                    SC = (Fmax - Fmin) / ST
                ElseIf inputs.G_IAD = 3 Then
                    PL = inputs.txtprelength
                    ST = inputs.txtfulllength - PL
                    results.txtWorkStrk = ST
                    SC = (Fmax - Fmin) / ST
                End If
                If inputs.G_ST = 1 Then
                    If inputs.stdChoosen = 3 Then
                        FST = (0.135 - 0.00625 * lsd / lwd) * UTS
                    Else
                        If inputs.stdChoosen = 4 Then
                            FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                        Else
                            FST = (300 / SI) + 30
                        End If
                    End If
                    IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
                Else
                    FST = 0
                    IT = 0
                End If
                ' DFmin grows with Fmin: with IT 11.19, ST 20 and Fmax 150, Fmin 50 gives 7.76 and
                ' Fmin 100 gives 35.52.
                DFmin = (Fmin - IT) * ST / (Fmax - Fmin)
                If DFmin > 0.5 Then
                    DFmax = DFmin + ST
                    ln = (G * (lwd ^ 4) * DFmin) / (8 * (Fmin - IT) * (lsd ^ 3))
                    If inputs.G_ST = 1 Then
                        CL = 1.03 * (ln + 1) * lwd
                    ElseIf inputs.G_ST = 2 Then
                        PITCH = 0.35 * lsd
                        CL = (PITCH * ln) + lwd
                    End If
                    ' Coil counts below 2 are passed over. Hook types 0–3 and 5 stop at the first
                    ' Fmin where CL + DFmin + 2·HT reaches PL.
                    If ln >= 2 Then
                        Select Case HK
                            Case 0, 1, 2, 3, 5
                                PL_cal = CL + DFmin + 2 * HT
                                If PL_cal >= PL Then
                                    Exit Do
                                End If
                            ' The eye type uses HT = 1.2·(lsd − lwd) and compares it with the band
                            ' getHookType set, 2.4·(lsd − lwd) to 30·lwd. Below Lval the design is
                            ' flagged, inside the band it is accepted, and otherwise the sweep
                            ' continues.
                            Case 4
                                HT = (1.2 * (lsd - lwd))
                                PL_cal = CL + DFmin + 2 * HT
                                If PL_cal >= PL Then
                                    If HT < Lval Then
                                        Flag_check = 1
                                        Exit Do
                                    ElseIf HT > Lval And HT < Uval Then
                                        Exit Do
                                    End If
                                End If
                        End Select
                    End If
                End If
                Fmin = Fmin + 0.1
            Loop
' The checks sit inside the table guard, so a failing guard returns the default value without
' them.
L2:
            FailureString = "" : FailureNumber = 0
            If results.txtmd < 0 Then
                Flag_check = 1
                FailureNumber = 10
                FailureString = FailureString & FailureNumber & "##"
            End If
            If results.txtid < 0 Then
                Flag_check = 1
                FailureNumber = 11
                FailureString = FailureString & FailureNumber & "##"
            End If
            If results.txtod < 0 Then
                Flag_check = 1
                FailureNumber = 12
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST < AST Then
                Flag_check = 1
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If
            If W_Cnt >= nd Then
                Flag_check = 1
                FailureNumber = 2
                FailureString = FailureString & FailureNumber & "##"
            End If
            If DFmin < 0 Then
                Flag_check = 1
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ln < LN_Var Then
                Flag_check = 1
                FailureNumber = 4
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST > AST And W_Cnt < nd Then
                If inputs.cbocoilprocess_1 = 1 Then
                    If inputs.stdChoosen = 3 Then
                        If PST > 600 Then
                            Flag_check = 1
                            FailureNumber = 5
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
            If lsd + lwd > OD_Var Then
                Flag_check = 1
                FailureNumber = 6
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PL - DFmin > UL_Var Then
                Flag_check = 1
                FailureNumber = 7
                FailureString = FailureString & FailureNumber & "##"
            End If
            If SI > SI_Var Then
                Flag_check = 1
                FailureNumber = 8
                FailureString = FailureString & FailureNumber & "##"
            End If
            results.FailureString = FailureString
            ' CalIndex 7 shares the rules of CalIndex 6: lengths from PL, hook height from HT.
            results = GetOutputsAll(7, results)
            Return results
        End If
L0:
    End Function

#End Region

#End Region

#Region "Calculate a Tension-Spring from the wire diameter"
#Region "Constant wire diameter."
    ''' <summary>
    ''' The wire diameter is given by cbowiredia, and lsd comes from G_SI, either a given diameter
    ''' or a given ratio times lwd. After stress and initial tension are checked against the forces,
    ''' G_SL chooses what else is given: total coils, free length with hook height, or free length
    ''' with total coils. Coil count, deflections, stroke and preload length then follow through the
    ''' rate G·lwd⁴/(8·ln·lsd³).
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D2_M1(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs
        Fmin = inputs.txtminimumforce : Fmax = inputs.txtmaximumforce : G = inputs.txtmodulus : lwd = inputs.cbowiredia : FS = inputs.cbosafety
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        nd = inputs.endDia
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        ' An empty table, or nulls in the first row, skip the whole calculation and the checks,
        ' returning the default value.
        If (DataSet1.Tables(0).Rows.Count <> 0 _
                AndAlso Not IsDBNull(DataSet1.Tables(0).Rows(0)(0)) _
                AndAlso Not IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS))) Then
            ' A process-1 wire below MinimumWireDia is flagged and skips straight to the checks.
            If inputs.cbocoilprocess_1 = 1 Then
                If lwd < MinimumWireDia Then
                    Flag_check = 1
                    GoTo L1
                End If
            End If
            If Temp_UTS = 0 Then
                UTS = inputs.txtMaterialStrength
            Else
                ' The strength for the given lwd comes from WireRowStrength over the filled table
                ' and column Temp_UTS.
                UTS = WireRowStrength(DataSet1.Tables(0), Temp_UTS, lwd)
            End If
            If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                PST = 0.5 * UTS / FS
            ElseIf inputs.stdChoosen = 3 Then
                PST = 0.45 * UTS / FS
                If inputs.cbocoilprocess_1 = 1 Then
                    If PST > 600 Then
                        GoTo L1
                    End If
                End If
            ElseIf inputs.stdChoosen = 4 Then
                If inputs.cbocoilprocess_1 = 1 Then
                    PST = 0.67 * (0.5 * UTS) / FS
                Else
                    PST = 0.8 * (0.5 * UTS) / FS
                End If
            End If
            ' G_SI = 1 derives lsd from the given diameter and G_SI = 2 from the given ratio;
            ' either way SI is then recomputed as lsd/lwd.
            If inputs.G_SI = 1 Then
                If inputs.G_DI = 1 Then
                    lsd = inputs.txtod - lwd
                ElseIf inputs.G_DI = 2 Then
                    lsd = inputs.txtmd
                ElseIf inputs.G_DI = 3 Then
                    lsd = inputs.txtid + lwd
                End If
            ElseIf inputs.G_SI = 2 Then
                SI = inputs.txtspringindex
                lsd = SI * lwd
            End If
            SI = lsd / lwd
            ' Ratios below 4 or above SI_Var are flagged and nothing further is derived.
            If SI < 4 Or SI > SI_Var Then
                Flag_check = 1
            Else
                results.txtod = lsd + lwd
                results.txtmd = lsd
                results.txtid = lsd - lwd
                WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
                If inputs.G_ST = 1 Then
                    If inputs.stdChoosen = 3 Then
                        FST = (0.135 - 0.00625 * lsd / lwd) * UTS
                    Else
                        If inputs.stdChoosen = 4 Then
                            FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                        Else
                            FST = (300 / SI) + 30
                        End If
                    End If
                    IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
                Else
                    FST = 0
                    IT = 0
                End If
                SST = (8 * SI * FSD * WF) / (PI * lwd ^ 2)
                ' Derivation continues only if the stress passes and Fmin exceeds IT; otherwise
                ' the design is flagged, and failure 15 reports Fmin below IT.
                If PST > AST And Fmin > IT Then
                    If inputs.G_SL = 1 Then
                        ' G_SL = 1: ln = total coils − 1, and DFmax is Fmax over the rate. With ln
                        ' 8, lsd 16, lwd 2, G 81500 and Fmax 150 that is 39 321 600/1 304 000 ≈
                        ' 30.15. ST is the share from Fmin to Fmax, 30.15·100/150 ≈ 20.1, and
                        ' DFmin is the rest, about 10.05. These figures ignore IT.
                        ln = inputs.txtTotCoils - 1
                        DFmax = (Fmax * ln * 8 * lsd ^ 3) / (lwd ^ 4 * G)
                        ST = (DFmax * (Fmax - Fmin)) / Fmax
                        DFmin = DFmax - ST
                        If inputs.G_ST = 1 Then
                            CL = 1.03 * (ln + 1) * lwd
                        ElseIf inputs.G_ST = 2 Then
                            PITCH = 0.35 * lsd
                            CL = (PITCH * ln) + lwd
                        End If
                        HT_given = inputs.txtHookH
                        Call getHookType(inputs)
                        ' For Closed Loop 1/2 the given hook height is used as it is. Every other
                        ' type needs it within half of its band, Lval/2 to Uval/2, or the design
                        ' is flagged and PL stays 0.
                        Select Case inputs.cboHookTypeListIndex
                            Case 5 '"Closed Loop 1/2"
                                ' PL is coils plus preload deflection plus two given hooks; with
                                ' CL 18.54, DFmin 10.05 and hook height 10 that is 48.59 before
                                ' formatting.
                                PL = RegionalObj1.FormatNumber(CL + DFmin + 2 * HT_given, "0")
                            Case Else
                                If HT_given >= Lval / 2 And HT_given <= Uval / 2 Then
                                    PL = RegionalObj1.FormatNumber(CL + DFmin + 2 * HT_given, "0")
                                Else
                                    Flag_check = 1
                                End If
                        End Select
                    ElseIf inputs.G_SL = 2 Then
                        FL = inputs.txtfreelength
                        HT_given = inputs.txtHookH
                        Call getHookType(inputs)
                        ' G_SL = 2: the coiled length is what the free length leaves after two
                        ' hooks of HT, the value getHookType computed, not txtHookH. A negative CL
                        ' is flagged.
                        CL = FL - (2 * HT)
                        If CL < 0 Then
                            Flag_check = 1
                        Else
                            If inputs.G_ST = 1 Then
                                ' ln inverts the coiled-length formula. For G_ST = 1, CL 18.54 and
                                ' lwd 2 give 18.54/2.06 − 1 = 8; for G_ST = 2, ln = (CL −
                                ' lwd)/(0.35·lsd).
                                ln = CL / (1.03 * lwd) - 1
                                DFmax = (Fmax * ln * 8 * lsd ^ 3) / (lwd ^ 4 * G)
                                ST = (DFmax * (Fmax - Fmin)) / Fmax
                                DFmin = DFmax - ST
                            ElseIf inputs.G_ST = 2 Then
                                PITCH = 0.35 * lsd
                                ln = (CL - lwd) / PITCH
                                DFmax = (Fmax * ln * 8 * lsd ^ 3) / (lwd ^ 4 * G)
                                ST = (DFmax * (Fmax - Fmin)) / Fmax
                                DFmin = DFmax - ST
                            End If
                            Select Case inputs.cboHookTypeListIndex
                                Case 5 '"Closed Loop 1/2"
                                    PL = RegionalObj1.FormatNumber(CL + DFmin + 2 * HT_given, "0")
                                Case Else
                                    If HT_given >= Lval / 2 And HT_given <= Uval / 2 Then
                                        PL = RegionalObj1.FormatNumber(CL + DFmin + 2 * HT_given, "0")
                                    Else
                                        Flag_check = 1
                                    End If
                            End Select
                        End If
                    ElseIf inputs.G_SL = 3 Then
                        ' G_SL = 3: with free length and total coils given, PL is the free length
                        ' plus DFmin. The hook type follows from where PL falls, half-loop band
                        ' first, as in the A2_A3 deflection variant, and HT_given carries the
                        ' derived height to GetOutputsAll.
                        FL = inputs.txtfreelength
                        ln = inputs.txtTotCoils - 1
                        If inputs.G_ST = 1 Then
                            CL = 1.03 * (ln + 1) * lwd
                            DFmax = (Fmax * ln * 8 * lsd ^ 3) / (lwd ^ 4 * G)
                            ST = (DFmax * (Fmax - Fmin)) / Fmax
                            DFmin = DFmax - ST
                            PL = RegionalObj1.FormatNumber(FL + DFmin, "0")
                        ElseIf inputs.G_ST = 2 Then
                            PITCH = 0.35 * lsd
                            CL = (PITCH * ln) + lwd
                            DFmax = (Fmax * ln * 8 * lsd ^ 3) / (lwd ^ 4 * G)
                            ST = (DFmax * (Fmax - Fmin)) / Fmax
                            DFmin = DFmax - ST
                            PL = RegionalObj1.FormatNumber(FL + DFmin, "0")
                        End If
                        Lval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                        Uval = RegionalObj1.FormatNumber(2.2 * (lsd - lwd), "0.00")
                        PL_cal = CL + DFmin + Lval
                        PL_2 = CL + DFmin + Uval
                        If Not (PL_cal > PL) AndAlso (PL >= PL_cal And PL <= PL_2) Then
                            HT = (PL - CL - DFmin) / 2
                            HT_given = HT
                            results.cboHookType = 1
                        Else
                            Lval = RegionalObj1.FormatNumber(1.1 * (lsd - lwd), "0.00")
                            Uval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                            PL_cal = CL + DFmin + Lval
                            PL_2 = CL + DFmin + Uval
                            If PL_cal > PL Then
                                Flag_check = 1
                            ElseIf PL >= PL_cal And PL <= PL_2 Then
                                HT = (PL - CL - DFmin) / 2
                                HT_given = HT
                                results.cboHookType = 0
                            End If
                        End If
                    End If
                Else
                    Flag_check = 1
                End If
            End If
L1:
            ' SC uses the derived stroke; on the early flag paths ST is still 0 and SC is reported
            ' as 0.
            SC = (Fmax - Fmin) / ST
            FailureString = "" : FailureNumber = 0
            If results.txtmd < 0 Then
                Flag_check = 1
                FailureNumber = 10
                FailureString = FailureString & FailureNumber & "##"
            End If
            If results.txtid < 0 Then
                Flag_check = 1
                FailureNumber = 11
                FailureString = FailureString & FailureNumber & "##"
            End If
            If results.txtod < 0 Then
                Flag_check = 1
                FailureNumber = 12
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST < AST Then
                Flag_check = 1
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If
            ' Failure 15 is checked only in this variant.
            If Fmin < IT Then
                Flag_check = 1
                FailureNumber = 15
                FailureString = FailureString & FailureNumber & "##"
            End If
            If DFmin < 0 Then
                Flag_check = 1
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ln < LN_Var Then
                Flag_check = 1
                FailureNumber = 4
                FailureString = FailureString & FailureNumber & "##"
            End If
            ' Failures 18 and 19: the hook height is under or over half the type's band. G_SL 1
            ' and 2 got Lval and Uval from getHookType for the input type; G_SL 3 set them to the
            ' band it tried last.
            If inputs.cboHookTypeListIndex <> 5 Then '"Closed Loop 1/2"
                If HT_given < Lval / 2 Then
                    Flag_check = 1
                    FailureNumber = 18
                    FailureString = FailureString & FailureNumber & "##"
                ElseIf HT_given > Uval / 2 Then
                    Flag_check = 1
                    FailureNumber = 19
                    FailureString = FailureString & FailureNumber & "##"
                End If
            End If
            ' Failure 20 repeats the minimum-wire test for a design that passed the stress check.
            If PST > AST Then
                If inputs.cbocoilprocess_1 = 1 Then
                    If lwd < MinimumWireDia Then
                        Flag_check = 1
                        FailureNumber = 20
                        FailureString = FailureString & FailureNumber & "##"
                    End If
                    If inputs.stdChoosen = 3 Then
                        If PST > 600 Then
                            Flag_check = 1
                            FailureNumber = 5
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
            If lsd + lwd > OD_Var Then
                Flag_check = 1
                FailureNumber = 6
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PL - DFmin > UL_Var Then
                Flag_check = 1
                FailureNumber = 7
                FailureString = FailureString & FailureNumber & "##"
            End If
            If SI > SI_Var Then
                Flag_check = 1
                FailureNumber = 8
                FailureString = FailureString & FailureNumber & "##"
            End If
            results.FailureString = FailureString
            ' CalIndex 8 reports HT_given as the hook height.
            results = GetOutputsAll(8, results)
            Return results
        End If
L0:
    End Function
#End Region
    ''' <summary>
    ''' Wire diameter and lsd are given as in D2_M1, but here the forces are the result. Fmin and
    ''' Fmax are not read from the input and stay 0 until derived from the lengths. Coils, hook
    ''' height and free length fix the coiled and free lengths; the preload and full lengths from
    ''' G_IAD then give DFmin and DFmax, and the rate G·lwd⁴/(8·ln·lsd³) turns these into forces.
    ''' </summary>
    Private Function prepTensionSpringAdvanced_D3_M1(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs) As clsTensSpringC.Struct_TensSpgOutputs
        On Error GoTo L0
        Dim results As clsTensSpringC.Struct_TensSpgOutputs
        G = inputs.txtmodulus : lwd = inputs.cbowiredia : FS = inputs.cbosafety
        If inputs.stdChoosen = 1 Then
            Str1 = Fill_ANSI_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 2 Then '"EU STDDIN2089"
            If inputs.txtmaterial = 0 Then
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        ElseIf inputs.stdChoosen = 3 Then '"EU STDDIN17223"
            Str1 = Fill_Din_Dia(inputs.txtmaterial)
        ElseIf inputs.stdChoosen = 4 Then '"RUSSIAN"
            Reduce_InitialTension = inputs.Reduction_InitialTension
            If inputs.txtmaterial = 0 Then
                Reduce_InitialTension = 30
                Temp_UTS = 0
                Str1 = "select * from SpringWireDia_User"
            Else
                Reduce_InitialTension = inputs.Reduction_InitialTension
                Temp_UTS = inputs.txtmaterial
                Str1 = "select * from spring_wireDia where wire_dia >= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.startDia) & " and wire_dia <= " &
                        RegionalObj1.Convert_LocalisedDecimalNumToDecimalNum(inputs.endDia)
            End If
        End If
        nd = inputs.endDia
        SqlCommand.Connection = rado
        SqlCommand.CommandText = Str1
        DataAdapter1.SelectCommand = SqlCommand
        DataAdapter1.Fill(DataSet1)
        If (DataSet1.Tables(0).Rows.Count <> 0 _
                AndAlso Not IsDBNull(DataSet1.Tables(0).Rows(0)(0)) _
                AndAlso Not IsDBNull(DataSet1.Tables(0).Rows(0)(Temp_UTS))) Then
            If inputs.cbocoilprocess_1 = 1 Then
                If lwd < MinimumWireDia Then
                    Flag_check = 1
                    GoTo L1
                End If
            End If
            If Temp_UTS = 0 Then
                UTS = inputs.txtMaterialStrength
            Else
                UTS = WireRowStrength(DataSet1.Tables(0), Temp_UTS, lwd)
            End If
            If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
                PST = 0.5 * UTS / FS
            ElseIf inputs.stdChoosen = 3 Then
                PST = 0.45 * UTS / FS
                If inputs.cbocoilprocess_1 = 1 Then
                    If PST > 600 Then
                        GoTo L1
                    End If
                End If
            ElseIf inputs.stdChoosen = 4 Then
                If inputs.cbocoilprocess_1 = 1 Then
                    PST = 0.67 * (0.5 * UTS) / FS
                Else
                    PST = 0.8 * (0.5 * UTS) / FS
                End If
            End If
            If inputs.G_SI = 1 Then
                If inputs.G_DI = 1 Then
                    lsd = inputs.txtod - lwd
                ElseIf inputs.G_DI = 2 Then
                    lsd = inputs.txtmd
                ElseIf inputs.G_DI = 3 Then
                    lsd = inputs.txtid + lwd
                End If
            ElseIf inputs.G_SI = 2 Then
                SI = inputs.txtspringindex
                lsd = SI * lwd
            End If
            SI = lsd / lwd
            If SI < 4 Or SI > SI_Var Then
                Flag_check = 1
            Else
                results.txtod = lsd + lwd
                results.txtmd = lsd
                results.txtid = lsd - lwd
                WF = ((4 * SI) - 1) / (4 * SI - 4) + (0.615 / SI)
                ' IT is computed for the reports only; the derived forces below do not include it.
                If inputs.G_ST = 1 Then
                    If inputs.stdChoosen = 3 Then
                        FST = (0.135 - 0.00625 * lsd / lwd) * UTS
                    Else
                        If inputs.stdChoosen = 4 Then
                            FST = (G / (100 * SI)) * (Reduce_InitialTension / 100)
                        Else
                            FST = (300 / SI) + 30
                        End If
                    End If
                    IT = (PI * (lwd ^ 3) * FST) / (8 * lsd * WF)
                Else
                    FST = 0
                    IT = 0
                End If
                If inputs.G_IAD = 1 Then
                    ST = inputs.txtWorkStrk
                    PL = inputs.txtfulllength - ST
                    results.txtprelength = PL
                    ' SC here divides by ST while Fmax and Fmin are both still 0; L1 recomputes it
                    ' once the forces are derived.
                    SC = (Fmax - Fmin) / ST
                ElseIf inputs.G_IAD = 2 Then
                    ST = inputs.txtWorkStrk
                    PL = inputs.txtprelength
                    results.txtfulllength = PL + ST
                    SC = (Fmax - Fmin) / ST
                ElseIf inputs.G_IAD = 3 Then
                    PL = inputs.txtprelength
                    ST = inputs.txtfulllength - PL
                    results.txtWorkStrk = ST
                    SC = (Fmax - Fmin) / ST
                End If
                If inputs.G_SL = 1 Then
                    HT_given = inputs.txtHookH
                    HTP = inputs.cboHookType
                    ' G_SL = 1: coils and hook height are given, and CL comes from the coil count
                    ' as elsewhere.
                    ln = inputs.txtTotCoils - 1
                    If inputs.G_ST = 1 Then
                        CL = 1.03 * (ln + 1) * lwd
                    ElseIf inputs.G_ST = 2 Then
                        PITCH = 0.35 * lsd
                        CL = (PITCH * ln) + lwd
                    End If
                    Call getHookType(inputs)
                    Select Case inputs.cboHookTypeListIndex
                        Case 5 '"Closed Loop 1/2"
                            ' Closed Loop 1/2 uses the given height, and DFmin is what PL leaves
                            ' after the coils and both hooks.
                            FL = CL + 2 * HT_given
                            ' The free length must be below the preload length. Otherwise the
                            ' spring is marked failed and the forces are not derived.
                            If FL < PL Then
                                DFmin = RegionalObj1.FormatNumber(PL - CL - 2 * HT_given, "")
                                DFmax = DFmin + ST
                                ' Fmax is DFmax times the rate, and Fmin scales Fmax by
                                ' DFmin/DFmax. With ln 8, lsd 16, lwd 2 and G 81500 the rate is 1
                                ' 304 000/262 144 ≈ 4.97, so DFmin 10 and ST 20 give Fmax ≈ 149.2
                                ' and Fmin ≈ 49.7.
                                Fmax = (DFmax * lwd ^ 4 * G) / (ln * 8 * lsd ^ 3)
                                Fmin = (DFmin * Fmax) / (ST + DFmin)
                            Else
                                Flag_check = 1
                            End If
                        Case Else
                            ' Other types check HT_given against half the band and report it, but
                            ' FL is built from HT, the value getHookType computed.
                            If HT_given >= Lval / 2 And HT_given <= Uval / 2 Then
                                FL = CL + 2 * HT
                                If FL < PL Then
                                    DFmin = RegionalObj1.FormatNumber(PL - CL - 2 * HT, "")
                                    DFmax = DFmin + ST
                                    Fmax = (DFmax * lwd ^ 4 * G) / (ln * 8 * lsd ^ 3)
                                    Fmin = (DFmin * Fmax) / (ST + DFmin)
                                Else
                                    Flag_check = 1
                                End If
                            Else
                                Flag_check = 1
                            End If
                    End Select
                ElseIf inputs.G_SL = 2 Then
                    ' G_SL = 2: free length and hook height are given, and CL is the rest. A
                    ' negative CL, or a free length beyond PL, is flagged and no forces are
                    ' derived.
                    HT = inputs.txtHookH
                    HT_given = HT
                    FL = inputs.txtfreelength
                    CL = FL - (2 * HT)
                    If CL < 0 Or FL > PL Then
                        Flag_check = 1
                    ElseIf inputs.G_ST = 1 Then
                        ' ln inverts the coiled-length formula, as in D2_M1.
                        ln = CL / (1.03 * lwd) - 1
                        DFmin = RegionalObj1.FormatNumber(PL - CL - 2 * HT, "")
                        DFmax = DFmin + ST
                        Fmax = (DFmax * lwd ^ 4 * G) / (ln * 8 * lsd ^ 3)
                        Fmin = (DFmin * Fmax) / (ST + DFmin)
                    ElseIf inputs.G_ST = 2 Then
                        PITCH = 0.35 * lsd
                        ln = (CL - lwd) / PITCH
                        DFmin = RegionalObj1.FormatNumber(PL - CL - 2 * HT, "")
                        DFmax = DFmin + ST
                        Fmax = (DFmax * lwd ^ 4 * G) / (ln * 8 * lsd ^ 3)
                        Fmin = (DFmin * Fmax) / (ST + DFmin)
                    End If
                ElseIf inputs.G_SL = 3 Then
                    FL = inputs.txtfreelength
                    ' G_SL = 3 takes PL from full length minus stroke whatever G_IAD said, and
                    ' treats all of FL − CL as hook space for both ends.
                    PL = inputs.txtfulllength - inputs.txtWorkStrk
                    ln = inputs.txtTotCoils - 1
                    If inputs.G_ST = 1 Then
                        CL = 1.03 * (ln + 1) * lwd
                    ElseIf inputs.G_ST = 2 Then
                        PITCH = 0.35 * lsd
                        CL = (PITCH * ln) + lwd
                    End If
                    HT = FL - CL
                    Lval = RegionalObj1.FormatNumber(1.1 * (lsd - lwd), "0.00")
                    Uval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                    ' The hook type is the first band, bounds included, that contains FL − CL:
                    ' 1.1–1.6, then 1.6–2.2 times lsd − lwd, then 2.4·(lsd − lwd) to 30·lwd. A
                    ' value matching none leaves cboHookType as it was.
                    If HT >= Lval And HT <= Uval Then
                        results.cboHookType = 0
                    Else
                        Lval = RegionalObj1.FormatNumber(1.6 * (lsd - lwd), "0.00")
                        Uval = RegionalObj1.FormatNumber(2.2 * (lsd - lwd), "0.00")
                        If HT >= Lval And HT <= Uval Then
                            results.cboHookType = 1
                        Else
                            Lval = RegionalObj1.FormatNumber(2.4 * (lsd - lwd), "0.00")
                            Uval = RegionalObj1.FormatNumber(30 * lwd, "0.00")
                            If HT >= Lval And HT <= Uval Then
                                results.cboHookType = 4
                            End If
                        End If
                    End If
                    ' HT is halved for one hook, and DFmin is the preload length minus the free
                    ' length.
                    HT = HT / 2
                    HT_given = HT
                    DFmin = RegionalObj1.FormatNumber(PL - FL, "")
                    DFmax = DFmin + ST
                    Fmax = (DFmax * lwd ^ 4 * G) / (ln * 8 * lsd ^ 3)
                    Fmin = (DFmin * Fmax) / (ST + DFmin)
                End If
                ' Full-load stress of the derived Fmax, for the stress check (failure 1) below.
                AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
            End If
L1:
            ' SC comes from the derived forces, for example (149.2 − 49.7)/20 ≈ 4.97, which equals
            ' the rate because both forces come from it.
            SC = (Fmax - Fmin) / ST
            FailureString = "" : FailureNumber = 0
            If results.txtmd < 0 Then
                Flag_check = 1
                FailureNumber = 10
                FailureString = FailureString & FailureNumber & "##"
            End If
            If results.txtid < 0 Then
                Flag_check = 1
                FailureNumber = 11
                FailureString = FailureString & FailureNumber & "##"
            End If
            If results.txtod < 0 Then
                Flag_check = 1
                FailureNumber = 12
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST < AST Then
                Flag_check = 1
                FailureNumber = 1
                FailureString = FailureString & FailureNumber & "##"
            End If
            ' Failure 16, checked only here: a negative coiled length.
            If CL < 0 Then
                Flag_check = 1
                FailureNumber = 16
                FailureString = FailureString & FailureNumber & "##"
            End If
            If DFmin < 0 Then
                Flag_check = 1
                FailureNumber = 3
                FailureString = FailureString & FailureNumber & "##"
            End If
            If ln < LN_Var Then
                Flag_check = 1
                FailureNumber = 4
                FailureString = FailureString & FailureNumber & "##"
            End If
            ' Failure 17, checked only here: a free length beyond the preload length.
            If FL > PL Then
                Flag_check = 1
                FailureNumber = 17
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PST > AST Then
                If inputs.cbocoilprocess_1 = 1 Then
                    If lwd < MinimumWireDia Then
                        Flag_check = 1
                        FailureNumber = 20
                        FailureString = FailureString & FailureNumber & "##"
                    End If
                    If inputs.stdChoosen = 3 Then
                        If PST > 600 Then
                            Flag_check = 1
                            FailureNumber = 5
                            FailureString = FailureString & FailureNumber & "##"
                        End If
                    End If
                End If
            End If
            If lsd + lwd > OD_Var Then
                Flag_check = 1
                FailureNumber = 6
                FailureString = FailureString & FailureNumber & "##"
            End If
            If PL - DFmin > UL_Var Then
                Flag_check = 1
                FailureNumber = 7
                FailureString = FailureString & FailureNumber & "##"
            End If
            If SI > SI_Var Then
                Flag_check = 1
                FailureNumber = 8
                FailureString = FailureString & FailureNumber & "##"
            End If
            results.FailureString = FailureString
            ' CalIndex 9 shares the rules of CalIndex 8.
            results = GetOutputsAll(9, results)
            Return results
        End If
L0:
    End Function
    ''' <summary>
    ''' Maps txtmaterial to a wire table, and to the column holding its strength, for stdChoosen 1.
    ''' Some tables serve two materials through different columns: materials 1 and 2 both read
    ''' spring_SteelWire, from columns 1 and 2. Temp_UTS is set as a side effect, so the caller can
    ''' rely on it only after this call. A material outside 0 to 15 returns no query text and leaves
    ''' Temp_UTS at 0.
    ''' </summary>
    Private Function Fill_ANSI_Dia(ByVal SpringMaterial As Short) As String
        On Error GoTo L0
        Temp_UTS = 0
        Select Case SpringMaterial
            Case 0
                Temp_UTS = 0
                Fill_ANSI_Dia = "select * from SpringWireDia_User"
            Case 1
                Temp_UTS = 1
                Fill_ANSI_Dia = "select * from spring_SteelWire"
            Case 2
                Temp_UTS = 2
                Fill_ANSI_Dia = "select * from spring_SteelWire"
            Case 3
                Temp_UTS = 1
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_1"
            Case 4
                Temp_UTS = 1
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_2"
            Case 5
                Temp_UTS = 2
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_2"
            Case 6
                Temp_UTS = 1
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_3"
            Case 7, 8, 9, 10
                Temp_UTS = 1
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_4"
            Case 11
                Temp_UTS = 1
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_5"
            Case 12
                Temp_UTS = 2
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_5"
            Case 13
                Temp_UTS = 1
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_6"
            Case 14
                Temp_UTS = 2
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_6"
            Case 15
                Temp_UTS = 1
                Fill_ANSI_Dia = "select * from SpringStainlessSteel_7"
        End Select
        Exit Function
L0:
    End Function
    ''' <summary>
    ''' Sets the limits for the standard and coil process. Standards 1 and 2 ignore the process,
    ''' while 3 and 4 handle only process values 0 and 1. Any other value, like any other standard,
    ''' leaves the limits at 0 from clear_all_results, which stops every SI loop and trips the size
    ''' checks. For standard 4 with process 0 MinimumWireDia stays 0, but it only matters when the
    ''' process is 1.
    ''' </summary>
    Private Sub SetVar(ByVal inputs As clsTensSpringC.Struct_TensSpgInputs)
        On Error GoTo L0
        If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Then
            ' With these values, failure 6 trips above an outside diameter of 340, failure 7 above
            ' an unloaded length of 1500, and SI is searched from 4 to 20.
            OD_Var = 340 : UL_Var = 1500 : LN_Var = 2 : SI_Var = 20 : SI = 4
            MinimumWireDia = 8
        ElseIf inputs.stdChoosen = 3 Then
            If inputs.cbocoilprocess_1 = 0 Then
                OD_Var = 160 : UL_Var = 630 : LN_Var = 3 : SI = 4 : SI_Var = 20
                MinimumWireDia = 8
            ElseIf inputs.cbocoilprocess_1 = 1 Then
                OD_Var = 300 : UL_Var = 800 : LN_Var = 3 : SI = 4 : SI_Var = 12
                MinimumWireDia = 8
            End If
        ElseIf inputs.stdChoosen = 4 Then
            If inputs.cbocoilprocess_1 = 0 Then
                OD_Var = 200 : UL_Var = 630 : LN_Var = 3 : SI = 4 : SI_Var = 22
            ElseIf inputs.cbocoilprocess_1 = 1 Then
                OD_Var = 460 : UL_Var = 900 : LN_Var = 3 : SI = 4 : SI_Var = 15
                MinimumWireDia = 8
            End If
        End If
L0:
    End Sub
    ''' <summary>
    ''' The stdChoosen 3 counterpart of Fill_ANSI_Dia covers materials 0 to 14, with materials 2 and
    ''' 3 sharing one table through columns 1 and 2. Any other value returns no query text.
    ''' </summary>
    Private Function Fill_Din_Dia(ByVal SpringMaterial As Short) As String
        On Error GoTo L0
        Temp_UTS = 0
        Select Case SpringMaterial
            Case 0
                Temp_UTS = 0
                Fill_Din_Dia = "select * from SpringWireDia_User"
            Case 1
                Temp_UTS = 1
                Fill_Din_Dia = "select * from spring_Steel_SL"
            Case 2
                Temp_UTS = 1
                Fill_Din_Dia = "select * from spring_Steel_SMDM"
            Case 3
                Temp_UTS = 2
                Fill_Din_Dia = "select * from spring_Steel_SMDM"
            Case 4
                Temp_UTS = 1
                Fill_Din_Dia = "select * from spring_Steel_SH"
            Case 5
                Temp_UTS = 1
                Fill_Din_Dia = "select * from spring_Steel_DH"
            Case 6
                Temp_UTS = 1
                Fill_Din_Dia = "select * from Spring_OilHardened_FDC"
            Case 7
                Temp_UTS = 1
                Fill_Din_Dia = "select * from Spring_OilHardened_FDCrV"
            Case 8
                Temp_UTS = 1
                Fill_Din_Dia = "select * from Spring_OilHardened_FDSiCr"
            Case 9
                Temp_UTS = 1
                Fill_Din_Dia = "select * from spring_Steel_TDCVDC"
            Case 10
                Temp_UTS = 1
                Fill_Din_Dia = "select * from spring_Steel_TDCrVVDCrV"
            Case 11
                Temp_UTS = 1
                Fill_Din_Dia = "select * from spring_Steel_TDSiCrVDSiCr"
            Case 12
                Temp_UTS = 1
                Fill_Din_Dia = "select * from Spring_StainlessSteel_4310"
            Case 13
                Temp_UTS = 1
                Fill_Din_Dia = "select * from Spring_StainlessSteel_4401"
            Case 14
                Temp_UTS = 1
                Fill_Din_Dia = "select * from Spring_StainlessSteel_4568"
        End Select
        Exit Function
L0:
    End Function
    ''' <summary>
    ''' CalIndex names the caller, from 1 for D1_M1 to 9 for D3_M1, and chooses where the lengths
    ''' and hook height come from. results is the caller's, with the hook type it chose. Infinite or
    ''' NaN values, for example from division by zero, are reported as 0.
    ''' </summary>
    Private Function GetOutputsAll(ByVal CalIndex As Integer, ByVal results As clsTensSpringC.Struct_TensSpgOutputs, Optional ByVal gHookHeight As Integer = 0) As clsTensSpringC.Struct_TensSpgOutputs

        ' Flag_check collects every flag set during the call, including branches that did not add
        ' a failure code.
        If Flag_check = 1 Then
            results.lblSprChkRes = False
        ElseIf Flag_check = 0 Then
            results.lblSprChkRes = True
        End If
        Dim HookHeight As Double
        ' CalIndex 1: the free length is PL − DFmin, and the hook height is half of what the free
        ' length leaves after CL. For example, PL 60, DFmin 7.76 and the stretched CL 21.46 give
        ' 52.24 and 15.39.
        If CalIndex = 1 Then
            If Double.IsInfinity(PL - DFmin) Or Double.IsNaN(PL - DFmin) Then
                results.txtfreelength = 0
            Else
                results.txtfreelength = PL - DFmin
            End If
            If Double.IsInfinity(PL) Or Double.IsNaN(PL) Then
                results.txtprelength = 0
            Else
                results.txtprelength = PL
            End If
            If Double.IsInfinity(PL + ST) Or Double.IsNaN(PL + ST) Then
                results.txtfulllength = 0
            Else
                results.txtfulllength = PL + ST
            End If
            If Double.IsInfinity((results.txtfreelength - CL) / 2) Or Double.IsNaN((results.txtfreelength - CL) / 2) Then
                results.txtHookH = 0
            Else
                results.txtHookH = (results.txtfreelength - CL) / 2
            End If
            HookHeight = results.txtHookH
        End If
        If CalIndex = 2 Then
            If Double.IsInfinity(PL - DFmin) Or Double.IsNaN(PL - DFmin) Then
                results.txtfreelength = 0
            Else
                results.txtfreelength = PL - DFmin
            End If
            If Double.IsInfinity(PL) Or Double.IsNaN(PL) Then
                results.txtprelength = 0
            Else
                results.txtprelength = PL
            End If
            If Double.IsInfinity(PL + ST) Or Double.IsNaN(PL + ST) Then
                results.txtfulllength = 0
            Else
                results.txtfulllength = PL + ST
            End If
            If Double.IsInfinity(HT) Or Double.IsNaN(HT) Then
                results.txtHookH = 0
            Else
                results.txtHookH = HT
            End If
            HookHeight = results.txtHookH
        End If
        ' CalIndex 3 builds the lengths from PL_cal, the preload length the A1 stroke search
        ' computed, since PL stays 0 there.
        If CalIndex = 3 Then
            If Double.IsInfinity(PL_cal) Or Double.IsNaN(PL_cal) Then
                results.txtprelength = 0
            Else
                results.txtprelength = PL_cal
            End If
            If Double.IsInfinity(PL_cal - DFmin) Or Double.IsNaN(PL_cal - DFmin) Then
                results.txtfreelength = 0
            Else
                results.txtfreelength = PL_cal - DFmin
            End If
            If Double.IsInfinity(PL_cal + ST) Or Double.IsNaN(PL_cal + ST) Then
                results.txtfulllength = 0
            Else
                results.txtfulllength = PL_cal + ST
            End If
            If Double.IsInfinity(HT) Or Double.IsNaN(HT) Then
                results.txtHookH = 0
            Else
                results.txtHookH = HT
            End If
            HookHeight = results.txtHookH
        End If
        If CalIndex = 4 Then
            If Double.IsInfinity(PL - DFmin) Or Double.IsNaN(PL - DFmin) Then
                results.txtfreelength = 0
            Else
                results.txtfreelength = PL - DFmin
            End If
            If Double.IsInfinity(PL) Or Double.IsNaN(PL) Then
                results.txtprelength = 0
            Else
                results.txtprelength = PL
            End If
            If Double.IsInfinity(PL + ST) Or Double.IsNaN(PL + ST) Then
                results.txtfulllength = 0
            Else
                results.txtfulllength = PL + ST
            End If
            If Double.IsInfinity(HT) Or Double.IsNaN(HT) Then
                results.txtHookH = 0
            Else
                results.txtHookH = HT
            End If
            HookHeight = results.txtHookH
        End If
        ' CalIndex 5 takes the hook height from gHookHeight, which is already a whole number.
        If CalIndex = 5 Then
            If Double.IsInfinity(PL - DFmin) Or Double.IsNaN(PL - DFmin) Then
                results.txtfreelength = 0
            Else
                results.txtfreelength = PL - DFmin
            End If
            If Double.IsInfinity(PL) Or Double.IsNaN(PL) Then
                results.txtprelength = 0
            Else
                results.txtprelength = PL
            End If
            If Double.IsInfinity(PL + ST) Or Double.IsNaN(PL + ST) Then
                results.txtfulllength = 0
            Else
                results.txtfulllength = PL + ST
            End If
            If Double.IsInfinity(gHookHeight) Or Double.IsNaN(gHookHeight) Then
                results.txtHookH = 0
            Else
                results.txtHookH = gHookHeight
            End If
            HookHeight = results.txtHookH
        End If
        If CalIndex = 6 Or CalIndex = 7 Then
            If Double.IsInfinity(PL - DFmin) Or Double.IsNaN(PL - DFmin) Then
                results.txtfreelength = 0
            Else
                results.txtfreelength = PL - DFmin
            End If
            If Double.IsInfinity(PL) Or Double.IsNaN(PL) Then
                results.txtprelength = 0
            Else
                results.txtprelength = PL
            End If
            If Double.IsInfinity(PL + ST) Or Double.IsNaN(PL + ST) Then
                results.txtfulllength = 0
            Else
                results.txtfulllength = PL + ST
            End If
            If Double.IsInfinity(HT) Or Double.IsNaN(HT) Then
                results.txtHookH = 0
            Else
                results.txtHookH = HT
            End If
            HookHeight = results.txtHookH
        End If
        If CalIndex = 8 Or CalIndex = 9 Then
            If Double.IsInfinity(PL - DFmin) Or Double.IsNaN(PL - DFmin) Then
                results.txtfreelength = 0
            Else
                results.txtfreelength = PL - DFmin
            End If
            If Double.IsInfinity(PL) Or Double.IsNaN(PL) Then
                results.txtprelength = 0
            Else
                results.txtprelength = PL
            End If
            If Double.IsInfinity(PL + ST) Or Double.IsNaN(PL + ST) Then
                results.txtfulllength = 0
            Else
                results.txtfulllength = PL + ST
            End If
            If Double.IsInfinity(HT_given) Or Double.IsNaN(HT_given) Then
                results.txtHookH = 0
            Else
                results.txtHookH = HT_given
            End If
            HookHeight = results.txtHookH
        End If
        ' These fields are common to all callers. The diameters are rewritten from lsd ± lwd,
        ' replacing those the prep functions set.
        If Double.IsInfinity(lwd) Or Double.IsNaN(lwd) Then
            results.cbowiredia = 0
        Else
            results.cbowiredia = lwd
        End If
        If Double.IsInfinity(ST) Or Double.IsNaN(ST) Then
            results.txtWorkStrk = 0
        Else
            results.txtWorkStrk = ST
        End If
        If Double.IsInfinity(lsd + lwd) Or Double.IsNaN(lsd + lwd) Then
            results.txtod = 0
        Else
            results.txtod = lsd + lwd
        End If
        If Double.IsInfinity(lsd) Or Double.IsNaN(lsd) Then
            results.txtmd = 0
        Else
            results.txtmd = lsd
        End If
        If Double.IsInfinity(lsd - lwd) Or Double.IsNaN(lsd - lwd) Then
            results.txtid = 0
        Else
            results.txtid = lsd - lwd
        End If
        If Double.IsInfinity(SI) Or Double.IsNaN(SI) Then
            results.txtspringindex = 0
        Else
            results.txtspringindex = SI
        End If
        If Double.IsInfinity(Fmin) Or Double.IsNaN(Fmin) Then
            results.txtminimumforce = 0
        Else
            results.txtminimumforce = Fmin
        End If
        If Double.IsInfinity(Fmax) Or Double.IsNaN(Fmax) Then
            results.txtmaximumforce = 0
        Else
            results.txtmaximumforce = Fmax
        End If
        ' Total coils are ln + 1 rounded to a whole number with the default of Math.Round, which
        ' rounds halves to even: ln 7.96 gives 9 and ln 7.5 gives 8.
        If Double.IsInfinity(Math.Round(ln + 1, 0)) Or Double.IsNaN(Math.Round(ln + 1, 0)) Then
            results.txtTotCoils = 0
        Else
            results.txtTotCoils = Math.Round(ln + 1, 0)
        End If
        If Double.IsInfinity(IT) Or Double.IsNaN(IT) Then
            results.txtIniTension = 0
        Else
            results.txtIniTension = IT
        End If
        If Double.IsInfinity(FST) Or Double.IsNaN(FST) Then
            results.txtFrStateStr = 0
        Else
            results.txtFrStateStr = FST
        End If
        If Double.IsInfinity(lwd) Or Double.IsNaN(lwd) Then
            results.txtTheThrPitch = 0
        Else
            results.txtTheThrPitch = lwd
        End If
        If Double.IsInfinity(WF) Or Double.IsNaN(WF) Then
            results.lblWCorFact = 0
        Else
            results.lblWCorFact = WF
        End If
        If Double.IsInfinity(SC) Or Double.IsNaN(SC) Then
            results.lblSprConst = 0
        Else
            results.lblSprConst = SC
        End If
        If Double.IsInfinity(CL) Or Double.IsNaN(CL) Then
            results.lblLenCoiledPart = 0
        Else
            results.lblLenCoiledPart = CL
        End If
        If Double.IsInfinity(DFmin) Or Double.IsNaN(DFmin) Then
            results.lblPreSprDefl = 0
        Else
            results.lblPreSprDefl = DFmin
        End If
        If Double.IsInfinity(DFmax) Or Double.IsNaN(DFmax) Then
            results.lblTotSprDefl = 0
        Else
            results.lblTotSprDefl = DFmax
        End If
        ' txtHookHF is the hook height over the inside diameter; an ID of 0 is caught first.
        If results.txtid = 0 Then
            results.txtHookHF = 0
        ElseIf Double.IsInfinity(results.txtHookH / results.txtid) Or Double.IsNaN(results.txtHookH / results.txtid) Then
            results.txtHookHF = 0
        Else
            results.txtHookHF = results.txtHookH / results.txtid
        End If
        ' AST is refreshed from the final Fmax. Both stresses are reported as 8·SI·F·WF/(π·lwd²),
        ' and a zero wire diameter reports both as 0.
        If lwd = 0 Then
            AST = 0
            results.lblPreLoadStress = 0
            results.lblFullLoadStr = 0
        Else
            AST = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
            If Double.IsInfinity((8 * SI * Fmin * WF) / (PI * lwd ^ 2)) Or Double.IsNaN((8 * SI * Fmin * WF) / (PI * lwd ^ 2)) Then
                results.lblPreLoadStress = 0
            Else
                results.lblPreLoadStress = (8 * SI * Fmin * WF) / (PI * lwd ^ 2)
            End If
            If Double.IsInfinity((8 * SI * Fmax * WF) / (PI * lwd ^ 2)) Or Double.IsNaN((8 * SI * Fmax * WF) / (PI * lwd ^ 2)) Then
                results.lblFullLoadStr = 0
            Else
                results.lblFullLoadStr = (8 * SI * Fmax * WF) / (PI * lwd ^ 2)
            End If
        End If
        If Double.IsInfinity(PST) Or Double.IsNaN(PST) Then
            results.txtAllTS = 0
        Else
            results.txtAllTS = PST
        End If
        ' Geometry checks: a nonpositive wire, outside diameter, coiled length, full length or
        ' hook height, or total coils of 3 or fewer, fail the design and add code 2. A value
        ' replaced by 0 above, such as an infinite hook height, also fails here. For example, ln
        ' 2.4 rounds to 3 total coils and fails.
        If lwd <= 0 Or lsd + lwd <= 0 Or CL <= 0 Or PL + ST <= 0 Or HookHeight <= 0 Or Math.Round(ln + 1, 0) <= 3 Then
            results.IsGeometryFail = True
            FailureString = FailureString & 2 & "##"
            results.lblSprChkRes = False
        End If
        If results.IsGeometryFail = False Then
            ' The full length must hold the coils and both hooks. A full length of 80 passes
            ' against 21.46 + 2·15.39 = 52.24; a full length of 50 would fail with code 2.
            If PL + ST < CL + (2 * HookHeight) Then
                results.IsGeometryFail = True
                FailureString = FailureString & 2 & "##"
                results.lblSprChkRes = False
            End If
        End If
        ' FailureString is written back because the geometry checks may have extended it after the
        ' caller copied it.
        results.FailureString = FailureString
        Return results
    End Function
#End Region

#End Region
End Module
