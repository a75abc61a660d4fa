' Computes the running-in allowance Y_alpha for a bevel gear pair and stores it in module-level
' variables. Base pitch deviations for pinion and gear are looked up in the SpurGearFPB table over
' the SQLite connection rado. The lookup uses the accuracy grade, the module range and each
' member's reference-diameter range. Each member's allowance then comes from a material-specific
' formula, capped by the speed vmt_1, and the two results are averaged. It reads M_mn, d_m1, d_m2,
' Alpha_n, Sigma_Hlim1/2 and vmt_1, so these must be set before it is called.
Imports System.Math
Imports System.Data.SQLite

Partial Module BevelGearAdv_Cal

    Public Sub Cal_RunAllowance_YAlpha(ByVal inputs As clsBevelGearC.Struct_BevelGearInputs)

        ' Any runtime error jumps to L0 and ends the routine, so every global not yet assigned
        ' keeps its previous value.
        On Error GoTo L0

        Dim da As New SQLiteDataAdapter
        Dim ds As New DataSet
        Dim cmd As New SQLiteCommand
        Dim Query_Str As String

        GearAccuracy = inputs.GearAccuracyGrade
        ' The module range is shared by both lookups; only the diameter range changes for the
        ' gear.
        ModuleRange = Cal_ModuleRange(M_mn)
        RefDiaRange = Cal_RefDiaRange(d_m1)
        Query_Str = "select GA_" + CStr(GearAccuracy) + " from SpurGearFPB where RefDiaRange=" + _
         CStr(RefDiaRange) + " and ModuleRange=" + CStr(ModuleRange)
        cmd.Connection = rado
        cmd.CommandText = Query_Str
        da.SelectCommand = cmd
        da.Fill(ds)

        ' Rows.Count serves as a truth test: with no matching row, fptP is left at whatever it
        ' held before.
        If ds.Tables(0).Rows.Count Then
            fptP = CDbl(ds.Tables(0).Rows(0)(0))
        End If

        RefDiaRange = Cal_RefDiaRange(d_m2)
        Query_Str = "select GA_" + CStr(GearAccuracy) + " from SpurGearFPB where RefDiaRange=" + _
         CStr(RefDiaRange) + " and ModuleRange=" + CStr(ModuleRange)
        cmd.Connection = rado
        cmd.CommandText = Query_Str
        da.SelectCommand = cmd
        ' Clearing is needed because Fill appends rows; without it, Rows(0) would still hold the
        ' pinion's value.
        ds.Clear()
        da.Fill(ds)

        If ds.Tables(0).Rows.Count Then
            fptG = CDbl(ds.Tables(0).Rows(0)(0))
        End If

        ' The factor is pi/180 and converts the degree angle to radians. For example, fptP = 10
        ' and Alpha_n = 20 give fpbP ≈ 10 × 0.9397 ≈ 9.40.
        fpbP = fptP * Cos(Alpha_n * 0.017453292519943295)
        fpbG = fptG * Cos(Alpha_n * 0.017453292519943295)

        ' Material codes select the formula. Any unlisted code falls to Case Else, leaving
        ' Y_alpha1 unchanged from its earlier value.
        Select Case inputs.Mat1
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", _
                 "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "35", "36"

                ' For example, fpbP = 9.4 and Sigma_Hlim1 = 1500 give 160 × 9.4 / 1500 ≈ 1.0.
                ' Above 5 the speed branches only lower this, to 12800/σ up to 10 and to 6400/σ
                ' beyond.
                Y_alpha1 = 160 * fpbP / Sigma_Hlim1

                If vmt_1 <= 5 Then
                    Y_alpha1 = 160 * fpbP / Sigma_Hlim1
                ElseIf vmt_1 > 5 And vmt_1 <= 10 Then
                    If Y_alpha1 > (12800 / Sigma_Hlim1) Then
                        Y_alpha1 = 12800 / Sigma_Hlim1
                    Else
                        Y_alpha1 = Y_alpha1
                    End If
                ElseIf vmt_1 > 10 Then
                    If Y_alpha1 > (6400 / Sigma_Hlim1) Then
                        Y_alpha1 = 6400 / Sigma_Hlim1
                    Else
                        Y_alpha1 = Y_alpha1
                    End If
                End If

                ' The result is then capped at 16 whatever the speed.
                If Y_alpha1 >= 16 Then
                    Y_alpha1 = 16
                Else
                    Y_alpha1 = Y_alpha1
                End If

            Case "19", "20"

                ' This formula has no speed dependence, only a cap of 3.
                Y_alpha1 = 0.075 * fpbP
                If Y_alpha1 >= 3 Then
                    Y_alpha1 = 3
                Else
                    Y_alpha1 = Y_alpha1
                End If

            Case "41", "42", "43", "44", "45", "46"

                ' Speed caps are 22 and 11, with no overall cap afterward.
                Y_alpha1 = 0.275 * fpbP

                If vmt_1 <= 5 Then
                    Y_alpha1 = 0.275 * fpbP
                ElseIf vmt_1 > 5 And vmt_1 <= 10 Then
                    If Y_alpha1 > 22 Then
                        Y_alpha1 = 22
                    Else
                        Y_alpha1 = Y_alpha1
                    End If
                ElseIf vmt_1 > 10 Then
                    If Y_alpha1 > 11 Then
                        Y_alpha1 = 11
                    Else
                        Y_alpha1 = Y_alpha1
                    End If
                End If
            Case Else

        End Select

        ' The gear follows the same rules with fpbG and its own Sigma_Hlim2, sharing vmt_1 with
        ' the pinion.
        Select Case inputs.Mat2
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", _
                 "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31", "32", "33", "34", "35", "36"

                Y_alpha2 = 160 * fpbG / Sigma_Hlim2

                If vmt_1 <= 5 Then                                         'Gear Two !!
                    Y_alpha2 = 160 * fpbG / Sigma_Hlim2
                ElseIf vmt_1 > 5 And vmt_1 <= 10 Then
                    If Y_alpha2 > (12800 / Sigma_Hlim2) Then
                        Y_alpha2 = 12800 / Sigma_Hlim2
                    Else
                        Y_alpha2 = Y_alpha2
                    End If
                ElseIf vmt_1 > 10 Then
                    If Y_alpha2 > (6400 / Sigma_Hlim2) Then
                        Y_alpha2 = 6400 / Sigma_Hlim2
                    Else
                        Y_alpha2 = Y_alpha2
                    End If
                End If

                If Y_alpha2 >= 16 Then
                    Y_alpha2 = 16
                Else
                    Y_alpha2 = Y_alpha2
                End If

            Case "19", "20"

                Y_alpha2 = 0.075 * fpbG
                If Y_alpha2 >= 3 Then
                    Y_alpha2 = 3
                Else
                    Y_alpha2 = Y_alpha2
                End If

            Case "41", "42", "43", "44", "45", "46"

                Y_alpha2 = 0.275 * fpbG

                If vmt_1 <= 5 Then
                    Y_alpha2 = 0.275 * fpbG
                ElseIf vmt_1 > 5 And vmt_1 <= 10 Then
                    If Y_alpha2 > 22 Then
                        Y_alpha2 = 22
                    Else
                        Y_alpha2 = Y_alpha2
                    End If
                ElseIf vmt_1 > 10 Then
                    If Y_alpha2 > 11 Then
                        Y_alpha2 = 11
                    Else
                        Y_alpha2 = Y_alpha2
                    End If
                End If
            ' An unlisted gear material leaves Y_alpha2 at its previous value.
            Case Else

        End Select

        ' The pair allowance is the plain mean, e.g. 1.0 and 1.2 give 1.1.
        Y_alpha = (Y_alpha1 + Y_alpha2) / 2


L0:
    End Sub
End Module
