' Works out the profile-shift correction, the helix angle and the tip, base and working diameters
' of a gear pair, along with the contact life factor ZNT, the notch factor Ydelta and the
' size-class indices. It reads and writes module-level state of SpurGearAdv_Cal (mn, mt, Beta,
' Alpha_n, a, a_given, Z1, Z2, d1, d2, T_cor and others). Most results therefore land in those
' shared fields rather than in return values. Cal_AccHelixAng depends on T_cor, T_cor_given, SS_1
' and retFromSelectBestSet being filled first, and its adjusted Beta, Z2 and mt feed later steps.
' Every routine traps runtime errors and exits silently, leaving whatever fields it had already
' written.
Imports System.Math
Imports SEERCommon
Partial Module SpurGearAdv_Cal

	''' <summary>
	''' Finds the total correction for the centre distance a_corr and gives all of it to gear 2,
	''' then derives the diameters from it. Results live only in the module fields it assigns.
	''' </summary>
	Private Function GetCorrection(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs, ByVal a_corr As Double) As clsSpurGearC.Struct_SpurGearOutPuts
		On Error GoTo ErrHand
		' Storing a_given here matters because the tip diameters below are based on the corrected
		' distance, not on a.
		a_given = a_corr
		' W1 is the cosine of the operating pressure angle: the nominal-to-actual distance ratio
		' times cos of the reference angle.
		W1 = a / a_given * Cos(Alpha_n * (PI / 180))
		Dim W1_root As Double
		' Capping W1_root stops Sqrt from getting a negative argument and stops the division by
		' zero when a ≥ a_given·(1/cos).
		If W1 >= 1 Then
			W1_root = 1
		Else
			W1_root = Sqrt((-1 * W1 * W1) + 1)
		End If
		' Arccos of W1 in degrees, built from the identity acos(x) = atan(-x/√(1-x²)) + π/2, where
		' 2·Atan(1) is π/2.
		Alpha_w = ((Atan(-1 * W1 / W1_root)) + (2 * Atan(1))) * (180 / PI)
		' Transverse pressure angle from tan αt = tan αn / cos β. At β = 0 it equals Alpha_n, the
		' spur case.
		V_1 = Tan(Alpha_n * (PI / 180)) / Cos(Beta * (PI / 180))
		Alpha_t = Atan(V_1) * (180 / PI)
		W1 = a / a_given * Cos(Alpha_t * (PI / 180))
		If W1 >= 1 Then
			W1_root = 1
		Else
			W1_root = Sqrt((-1 * W1 * W1) + 1)
		End If
		Alpha_wt = ((Atan(-1 * W1 / W1_root)) + (2 * Atan(1))) * (180 / PI)


		' Involute function inv(α) = tan α − α, taken in radians. The change in involute between
		' working and reference angle drives the correction.
		inv_Alpha_wt = Tan(Alpha_wt * (PI / 180)) - (Alpha_wt * (PI / 180))
		inv_Alpha_t = Tan(Alpha_t * (PI / 180)) - (Alpha_t * (PI / 180))

		' TG 2 uses Z2 − Z1, matching the a = (d2 − d1)/2 centre distance used elsewhere for that
		' type. If a equals a_given, then Alpha_wt equals Alpha_t, the involute difference is zero
		' and so is T_cor.
		If inputs.TG = 1 Then
			T_cor = (Z1 + Z2) * (inv_Alpha_wt - inv_Alpha_t) / (2 * Tan(Alpha_n * (PI / 180)))
		ElseIf inputs.TG = 2 Then
			T_cor = (Z2 - Z1) * (inv_Alpha_wt - inv_Alpha_t) / (2 * Tan(Alpha_n * (PI / 180)))
		End If
		' Rounding to four decimals here means x2 and the diameters below use the rounded value.
		T_cor = regionalObj.FormatNumber(T_cor, "0.0000")
		' Each handled CG value sets x1 to zero, so x2 carries the whole of T_cor. A CG outside
		' 1–3 leaves x1 and x2 as they already were.
		If inputs.CG = 1 Then
			x1 = 0
			If inputs.TG = 1 Then
				x2 = T_cor - x1
			ElseIf inputs.TG = 2 Then
				x2 = T_cor + x1
			End If
		ElseIf inputs.CG = 2 Or inputs.CG = 3 Then
			x1 = 0
			If inputs.TG = 1 Then
				x2 = T_cor - x1
			ElseIf inputs.TG = 2 Then
				x2 = T_cor + x1
			End If
		End If

		' Each tip diameter comes from the centre distance and the mating gear's reference
		' diameter and correction. Example: a_given = 50, mn = 2, x2 = 0, d2 = 60 gives Da1 = 2·52
		' − 60 = 44.
		If inputs.TG = 1 Then
			Da1 = (2 * (a_given + mn - (x2 * mn))) - d2
			Da2 = (2 * (a_given + mn - (x1 * mn))) - d1
			Db1 = (d1 * Cos(Alpha_n * (PI / 180)))
			Db2 = (d2 * Cos(Alpha_n * (PI / 180)))
			' Working diameters scale the base diameters by 1/cos of the operating pressure angle.
			Dw1 = (d1 * Cos(Alpha_n * (PI / 180))) / Cos(Alpha_w * (PI / 180))
			Dw2 = (d2 * Cos(Alpha_n * (PI / 180))) / Cos(Alpha_w * (PI / 180))
		ElseIf inputs.TG = 2 Then
			' For TG 2 the signs of the distance terms flip, so Da1 subtracts from d2 and Da2 adds
			' to d1.
			Da1 = d2 - (2 * (a_given - mn - x2 * mn))
			Da2 = d1 + (2 * (a_given - mn - x1 * mn))
			Db1 = (d1 * Cos(Alpha_n * (PI / 180)))
			Db2 = (d2 * Cos(Alpha_n * (PI / 180)))
			Dw1 = (d1 * Cos(Alpha_n * (PI / 180))) / Cos(Alpha_w * (PI / 180))
			Dw2 = (d2 * Cos(Alpha_n * (PI / 180))) / Cos(Alpha_w * (PI / 180))
		End If
		Exit Function
' Any runtime error lands here and returns without undoing fields already written.
ErrHand:
		Exit Function
	End Function

	''' <summary>
	''' Adjusts tooth count and helix angle so the computed correction meets the target T_cor_given,
	''' then passes the result to Cal_ContRatio_Helix.
	''' </summary>
	Private Sub Cal_AccHelixAng(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
		On Error GoTo ErrHand
		' When both the target and the current correction are zero there is nothing to match, so
		' Beta and the teeth stay untouched.
		If T_cor_given = 0 And T_cor = 0 Then
			Exit Sub
		End If
		Dim TCO As Double
		Dim W1_root As Double
		' CG 1, 2 and 4 take the teeth and contact ratio from the selected SS_1 entry, with d1 and
		' d2 based on the mt already in the field. CG 3 uses the user's tooth counts.
		If inputs.CG = 1 Or inputs.CG = 2 Or inputs.CG = 4 Then
			Z1 = SS_1(retFromSelectBestSet).SS_Z1
			Z2 = SS_1(retFromSelectBestSet).SS_Z2
			Cont_ratio = SS_1(retFromSelectBestSet).SS_CR
			d1 = Z1 * mt
			d2 = Z2 * mt
			If inputs.TG = 1 Then
				a = (d1 + d2) / 2
			ElseIf inputs.TG = 2 Then
				a = (d2 - d1) / 2
			End If
			a_given = inputs.cboCentDist
		ElseIf inputs.CG = 3 Then
			Z1 = inputs.cboTeeth1
			Z2 = inputs.cboTeeth2
			Cont_ratio = Cont_ratio
			d1 = Z1 * mt
			d2 = Z2 * mt
		End If
		' With a_given fixed, removing teeth from gear 2 shrinks a, which raises Alpha_wt and so
		' raises the correction. The loop keeps dropping Z2 until TCO goes past the target.
		If T_cor < T_cor_given Then
			TCO = T_cor
			mt = mn / Cos(Beta * (PI / 180))
			' Z2 is lowered before the first pass, so the first TCO tried is already for one tooth
			' fewer.
			Z2 = Z2 - 1
			While T_cor_given >= TCO
				d1 = Z1 * mt
				d2 = Z2 * mt
				If inputs.TG = 1 Then
					a = (d1 + d2) / 2
				ElseIf inputs.TG = 2 Then
					a = (d2 - d1) / 2
				End If
				' Rounding a to two decimals makes TCO move in discrete steps rather than
				' smoothly.
				a = regionalObj.FormatNumber(a, "0.00")
				V_1 = Tan(Alpha_n * (PI / 180)) / Cos(Beta * (PI / 180))
				Alpha_t = Atan(V_1) * (180 / PI)
				W1 = a / a_given * Cos(Alpha_t * (PI / 180))
				If W1 >= 1 Then
					W1_root = 1
				Else
					W1_root = Sqrt((-1 * W1 * W1) + 1)
				End If
				Alpha_wt = ((Atan(-1 * W1 / W1_root)) + (2 * Atan(1))) * (180 / PI)

				inv_Alpha_wt = Tan(Alpha_wt * (PI / 180)) - (Alpha_wt * (PI / 180))
				inv_Alpha_t = Tan(Alpha_t * (PI / 180)) - (Alpha_t * (PI / 180))

				' Same correction formula as in GetCorrection, choosing the tooth sum or
				' difference by TG.
				TCO = If(inputs.TG = 2, Z2 - Z1, Z1 + Z2) * (inv_Alpha_wt - inv_Alpha_t) / (2 * Tan(Alpha_n * (PI / 180)))
				TCO = regionalObj.FormatNumber(TCO, "0.0000")
				Z2 = Z2 - 1
			End While
			' The loop lowers Z2 once more after its last evaluation, so this restores the Z2
			' whose TCO first exceeded the target.
			Z2 = Z2 + 1
		ElseIf T_cor > T_cor_given Then
			TCO = T_cor
		End If
		' A larger Beta raises mt, d1, d2 and a, which lowers Alpha_wt and so lowers TCO. Beta
		' rises by 0.01° per pass until TCO falls below T_cor_given.
		While TCO >= T_cor_given
			V_1 = Tan(Alpha_n * (PI / 180)) / Cos(Beta * (PI / 180))
			Alpha_t = Atan(V_1) * (180 / PI)
			mt = mn / Cos(Beta * (PI / 180))
			d1 = Z1 * mt
			d2 = Z2 * mt
			If inputs.TG = 1 Then
				a = (d1 + d2) / 2
			ElseIf inputs.TG = 2 Then
				a = (d2 - d1) / 2
			End If
			a = regionalObj.FormatNumber(a, "0.00")
			W1 = a / a_given * Cos(Alpha_t * (PI / 180))
			If W1 >= 1 Then
				W1_root = 1
			Else
				W1_root = Sqrt((-1 * W1 * W1) + 1)
			End If
			Alpha_wt = ((Atan(-1 * W1 / W1_root)) + (2 * Atan(1))) * (180 / PI)

			inv_Alpha_wt = Tan(Alpha_wt * (PI / 180)) - (Alpha_wt * (PI / 180))
			inv_Alpha_t = Tan(Alpha_t * (PI / 180)) - (Alpha_t * (PI / 180))

			TCO = If(inputs.TG = 2, Z2 - Z1, Z1 + Z2) * (inv_Alpha_wt - inv_Alpha_t) / (2 * Tan(Alpha_n * (PI / 180)))
			TCO = regionalObj.FormatNumber(TCO, "0.0000")
			' The increment comes after TCO is computed, so on exit Beta sits one step past the
			' angle that last produced TCO.
			Beta = Beta + 0.01
		End While
		' Stepping back 0.01° yields the first angle whose TCO dropped below the target, rounded
		' to four decimals.
		Beta = regionalObj.FormatNumber(Beta - 0.01, "0.0000")
		mt = mn / Cos(Beta * (PI / 180))
		V_1 = (Sin(Beta * (PI / 180)) * Cos(Alpha_n * (PI / 180)))
		' Base helix angle from sin βb = sin β · cos αn, with arcsin written as atan(x/√(1−x²)).
		Beta_B = Atan(V_1 / Sqrt((-1 * V_1 * V_1) + 1)) * (180 / PI)
		Beta_B = regionalObj.FormatNumber(Beta_B, "0.000")
		' Gear ratio as teeth of gear 2 over gear 1, rounded to three decimals.
		U = regionalObj.FormatNumber(Z2 / Z1, "0.000")
		Cal_ContRatio_Helix(d1, d2, Z1, Z2, U, T_cor_given, a_given, inputs)
		Exit Sub
ErrHand:
		Exit Sub
	End Sub

	''' <summary>
	''' Recomputes the correction for a chosen tooth pair and helix angle and fills an output
	''' structure. The parameters Z1, Z2, Cont_ratio and Beta shadow the module members with those
	''' names, so changes to them here stay local.
	''' </summary>
	Private Function GetFinalCorrection(ByVal Z1 As Double, ByVal Z2 As Double, ByVal Cont_ratio As Double, ByVal Beta As Double, ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
		Dim outputs As clsSpurGearC.Struct_SpurGearOutPuts
		On Error GoTo ErrHand
		' CG 1 and 2 keep the caller's teeth and compare the nominal distance with the user's
		' centre distance.
		If inputs.CG = 1 Or inputs.CG = 2 Then
			mt = mn / Cos(Beta * (PI / 180))
			d1 = Z1 * mt
			d2 = Z2 * mt
			If inputs.TG = 1 Then
				a = (d1 + d2) / 2
			ElseIf inputs.TG = 2 Then
				a = (d2 - d1) / 2
			End If
			a_given = inputs.cboCentDist
			outputs.cboCentDist = a_given
		ElseIf inputs.CG = 3 Then
			Z1 = inputs.cboTeeth1
			Z2 = inputs.cboTeeth2
			mn = inputs.cboModule
			mt = mn / Cos(Beta * (PI / 180))
			d1 = Z1 * mt
			d2 = Z2 * mt
			If inputs.TG = 1 Then
				a = (d1 + d2) / 2
			ElseIf inputs.TG = 2 Then
				a = (d2 - d1) / 2
			End If
			a_given = a
			outputs.cboCentDist = a
		End If
		' Same arccos construction as GetCorrection, giving the normal and then the transverse
		' operating angle.
		W1 = a / a_given * Cos(Alpha_n * (PI / 180))
		Dim W1_root As Double
		If W1 >= 1 Then
			W1_root = 1
		Else
			W1_root = Sqrt((-1 * W1 * W1) + 1)
		End If
		Alpha_w = ((Atan(-1 * W1 / W1_root)) + (2 * Atan(1))) * (180 / PI)

		V_1 = Tan(Alpha_n * (PI / 180)) / Cos(Beta * (PI / 180))
		Alpha_t = Atan(V_1) * (180 / PI)
		W1 = a / a_given * Cos(Alpha_t * (PI / 180))
		If W1 >= 1 Then
			W1_root = 1
		Else
			W1_root = Sqrt((-1 * W1 * W1) + 1)
		End If
		Alpha_wt = ((Atan(-1 * W1 / W1_root)) + (2 * Atan(1))) * (180 / PI)

		inv_Alpha_wt = Tan(Alpha_wt * (PI / 180)) - (Alpha_wt * (PI / 180))
		inv_Alpha_t = Tan(Alpha_t * (PI / 180)) - (Alpha_t * (PI / 180))

		If inputs.TG = 1 Then
			T_cor = (Z1 + Z2) * (inv_Alpha_wt - inv_Alpha_t) / (2 * Tan(Alpha_n * (PI / 180)))
		ElseIf inputs.TG = 2 Then
			T_cor = (Z2 - Z1) * (inv_Alpha_wt - inv_Alpha_t) / (2 * Tan(Alpha_n * (PI / 180)))
		End If

		' This path rounds to three decimals, while GetCorrection and Cal_AccHelixAng use four.
		T_cor = regionalObj.FormatNumber(T_cor, "0.000")
		x1 = 0

		If inputs.TG = 1 Then
			x2 = T_cor - x1
		ElseIf inputs.TG = 2 Then
			x2 = T_cor + x1
		End If
		' Results are copied out only when T_cor lies within −1 to 1.5 inclusive. Otherwise the
		' function result is never assigned and the caller gets a default-valued structure, even
		' though outputs.cboCentDist was set.
		If Not (T_cor < -1) And Not (T_cor > 1.5) Then
			outputs.cboTeeth1 = Z1
			outputs.cboTeeth2 = Z2
			outputs.txtUnitCorrTot = T_cor
			outputs.txtUnitCorr1 = x1
			outputs.txtUnitCorr2 = x2
			outputs.txtTanPreAng = Alpha_t
			outputs.txtOprPreAng = Alpha_w
			outputs.txtTanOprPreAng = Alpha_wt
			GetFinalCorrection = outputs
		End If
		Exit Function
ErrHand:
		Exit Function
	End Function

	''' <summary>
	''' Picks the contact life factor for each gear from the load-cycle count and a material group,
	''' writing ZNT1 and ZNT2. Its return structure is never filled.
	''' </summary>
	Private Function Cal_LifeFactor_ZNT(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs) As clsSpurGearC.Struct_SpurGearOutPuts
		On Error GoTo ErrHand
		Dim temp, temp_ZNT1, temp_ZNT1_high, temp_ZNT1_low, temp_ZNT1_up, delta_up, delta_low As Double
		' temp holds the required number of load cycles; each band below is selected by it.
		temp = inputs.txtDurability
		' Standards other than 1–4, or material codes missing from the Case lists, leave ZNT1 and
		' ZNT2 as they were.
		If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
			Select Case inputs.Mat1
				Case 0
					' Material 0 gets a neutral factor of 1.
					ZNT1 = 1
				Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30
					If temp <= 600000 Then
						ZNT1 = 1.6
					ElseIf temp > 600000 And temp <= 10000000.0 Then
						ZNT1 = 1.599
						temp_ZNT1_low = 600000
						temp_ZNT1_high = 10000000.0
						temp_ZNT1 = 1.6
						temp_ZNT1_up = 1.3
						' The stepping solves (Zup−Z)/(Z−Zstart) = (Nhigh−N)/(N−Nlow), which is
						' linear interpolation between (Nlow, Zstart) and (Nhigh, Zup). Example: N
						' = 5,300,000 gives delta_up = 1 and an exact value of 1.45. Because
						' delta_low is computed before the decrement, the loop exits with Z one
						' step below the first value that met the condition, about 1.439.
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						' The loop runs only while delta_low is at least delta_up; if the starting
						' ratio is already smaller, ZNT1 keeps its start value.
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							ZNT1 = ZNT1 - 0.01
						End While
					ElseIf temp > 10000000.0 And temp <= 1000000000.0 Then
						ZNT1 = 1.299
						temp_ZNT1_low = 10000000.0
						temp_ZNT1_high = 1000000000.0
						temp_ZNT1 = 1.3
						temp_ZNT1_up = 1
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							' This band steps by 0.001, ten times finer than the others.
							ZNT1 = ZNT1 - 0.001
						End While
					ElseIf temp > 1000000000.0 And temp <= 10000000000.0 Then
						ZNT1 = 0.999
						temp_ZNT1_low = 1000000000.0
						temp_ZNT1_high = 10000000000.0
						temp_ZNT1 = 1
						temp_ZNT1_up = 0.85
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							ZNT1 = ZNT1 - 0.01
						End While
					ElseIf temp > 10000000000.0 Then
						' Beyond the last band the factor is held at its lower limit of 0.85.
						ZNT1 = 0.85
					End If
				Case 27, 28, 29, 31, 32, 33, 34, 35, 36
					If temp <= 100000 Then
						ZNT1 = 1.6
					ElseIf temp > 100000 And temp <= 50000000.0 Then
						ZNT1 = 1.6
						temp_ZNT1_low = 100000
						temp_ZNT1_high = 50000000.0
						temp_ZNT1 = 1.6
						temp_ZNT1_up = 1
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							ZNT1 = ZNT1 - 0.01
						End While
					ElseIf temp > 50000000.0 And temp <= 10000000000.0 Then
						ZNT1 = 1
						temp_ZNT1_low = 50000000.0
						temp_ZNT1_high = 10000000000.0
						temp_ZNT1 = 1
						temp_ZNT1_up = 0.85
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							ZNT1 = ZNT1 - 0.01
						End While
					ElseIf temp > 1000000000.0 Then
						ZNT1 = 0.85
					End If
				Case 41, 42, 43, 44, 45, 46
					If temp <= 100000 Then
						ZNT1 = 1.3
					ElseIf temp > 100000 And temp <= 2000000.0 Then
						ZNT1 = 1.3
						temp_ZNT1_low = 100000
						temp_ZNT1_high = 2000000.0
						temp_ZNT1 = 1.3
						temp_ZNT1_up = 1
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							ZNT1 = ZNT1 - 0.01
						End While
					ElseIf temp > 2000000.0 And temp <= 10000000000.0 Then
						ZNT1 = 1
						temp_ZNT1_low = 2000000.0
						temp_ZNT1_high = 10000000000.0
						temp_ZNT1 = 1
						temp_ZNT1_up = 0.85
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							ZNT1 = ZNT1 - 0.01
						End While
					ElseIf temp > 1000000000.0 Then
						ZNT1 = 0.85
					End If
				Case 19, 20
					If temp <= 100000 Then
						ZNT1 = 1.1
					ElseIf temp > 100000 And temp <= 2000000.0 Then
						ZNT1 = 1.1
						temp_ZNT1_low = 100000
						temp_ZNT1_high = 2000000.0
						temp_ZNT1 = 1.1
						temp_ZNT1_up = 1
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							ZNT1 = ZNT1 - 0.01
						End While
					ElseIf temp > 2000000.0 And temp <= 10000000000.0 Then
						ZNT1 = 1
						temp_ZNT1_low = 2000000.0
						temp_ZNT1_high = 10000000000.0
						temp_ZNT1 = 1
						temp_ZNT1_up = 0.85
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT1) / (ZNT1 - temp_ZNT1)
							ZNT1 = ZNT1 - 0.01
						End While
					ElseIf temp > 1000000000.0 Then
						ZNT1 = 0.85
					End If

			End Select
			' Gear 2 uses the same bands and start values as gear 1. Most branches exit right
			' after setting ZNT2 because nothing follows the Select.
			Select Case inputs.Mat2
				Case 0
					ZNT2 = 1
					Exit Function
				Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30
					If temp <= 600000 Then
						ZNT2 = 1.6
						Exit Function
					ElseIf temp > 600000 And temp <= 10000000.0 Then
						ZNT2 = 1.599
						temp_ZNT1_low = 600000
						temp_ZNT1_high = 10000000.0
						temp_ZNT1 = 1.6
						temp_ZNT1_up = 1.3
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.01
						End While
						Exit Function
					ElseIf temp > 10000000.0 And temp <= 1000000000.0 Then
						ZNT2 = 1.299
						temp_ZNT1_low = 10000000.0
						temp_ZNT1_high = 1000000000.0
						temp_ZNT1 = 1.3
						temp_ZNT1_up = 1
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.001
						End While
						Exit Function
					ElseIf temp > 1000000000.0 And temp <= 10000000000.0 Then
						ZNT2 = 0.999
						temp_ZNT1_low = 1000000000.0
						temp_ZNT1_high = 10000000000.0
						temp_ZNT1 = 1
						temp_ZNT1_up = 0.85
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.01
						End While
						Exit Function
					ElseIf temp > 10000000000.0 Then
						ZNT2 = 0.85
						Exit Function
					End If
				Case 27, 28, 29, 31, 32, 33, 34, 35, 36
					If temp <= 100000 Then
						ZNT2 = 1.6
						Exit Function
					ElseIf temp > 100000 And temp <= 50000000.0 Then
						ZNT2 = 1.6
						temp_ZNT1_low = 100000
						temp_ZNT1_high = 50000000.0
						temp_ZNT1 = 1.6
						temp_ZNT1_up = 1
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.01
						End While
						Exit Function
					ElseIf temp > 50000000.0 And temp <= 10000000000.0 Then
						ZNT2 = 1
						temp_ZNT1_low = 50000000.0
						temp_ZNT1_high = 10000000000.0
						temp_ZNT1 = 1
						temp_ZNT1_up = 0.85
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.01
						End While
						Exit Function
					ElseIf temp > 1000000000.0 Then
						ZNT2 = 0.85
						Exit Function
					End If
				Case 41, 42, 43, 44, 45, 46
					If temp <= 100000 Then
						ZNT2 = 1.3
						Exit Function
					ElseIf temp > 100000 And temp <= 2000000.0 Then
						ZNT2 = 1.3
						temp_ZNT1_low = 100000
						temp_ZNT1_high = 2000000.0
						temp_ZNT1 = 1.3
						temp_ZNT1_up = 1
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.01
						End While
						Exit Function
					ElseIf temp > 2000000.0 And temp <= 10000000000.0 Then
						ZNT2 = 1
						temp_ZNT1_low = 2000000.0
						temp_ZNT1_high = 10000000000.0
						temp_ZNT1 = 1
						temp_ZNT1_up = 0.85
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.01
						End While
						Exit Function
					ElseIf temp > 1000000000.0 Then
						ZNT2 = 0.85
						Exit Function
					End If
				Case 19, 20
					If temp <= 100000 Then
						ZNT2 = 1.1
					ElseIf temp > 100000 And temp <= 2000000.0 Then
						ZNT2 = 1.1
						temp_ZNT1_low = 100000
						temp_ZNT1_high = 2000000.0
						temp_ZNT1 = 1.1
						temp_ZNT1_up = 1
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.01
						End While
					ElseIf temp > 2000000.0 And temp <= 10000000000.0 Then
						ZNT2 = 1
						temp_ZNT1_low = 2000000.0
						temp_ZNT1_high = 10000000000.0
						temp_ZNT1 = 1
						temp_ZNT1_up = 0.85
						delta_up = (temp_ZNT1_high - temp) / (temp - temp_ZNT1_low)
						delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
						While delta_low >= delta_up
							delta_low = (temp_ZNT1_up - ZNT2) / (ZNT2 - temp_ZNT1)
							ZNT2 = ZNT2 - 0.01
						End While
					ElseIf temp > 1000000000.0 Then
						ZNT2 = 0.85
					End If
			End Select
		End If
		Exit Function
ErrHand:
		Exit Function
	End Function

	''' <summary>
	''' Sets the notch-sensitivity factor for each gear from its stress-correction factor and
	''' material group. YSa1 and YSa2 must already be computed.
	''' </summary>
	Private Sub Cal_NotchSensitivityFactor_Ydelta(ByVal inputs As clsSpurGearC.Struct_SpurGearInputs)
		On Error GoTo ErrHand
		If inputs.stdChoosen = 1 Or inputs.stdChoosen = 2 Or inputs.stdChoosen = 3 Or inputs.stdChoosen = 4 Then
			Select Case inputs.Mat1
				Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30
					' Material 0 shares this linear rule, unlike the life factor where it gives 1.
					' Example: YSa1 = 2 gives 0.52·2 + 0.2 = 1.24.
					Ydelta_1 = 0.52 * YSa1 + 0.2
				Case 27, 28, 29, 31, 32, 33, 34, 35, 36
					' Example: YSa1 = 2 gives 0.26·2 + 0.6 = 1.12.
					Ydelta_1 = 0.26 * YSa1 + 0.6
				Case 41, 42, 43, 44, 45, 46
					' Group 41–46 ignores YSa and uses a constant 1. Unlisted material codes leave
					' Ydelta unchanged.
					Ydelta_1 = 1
			End Select
			Select Case inputs.Mat2
				Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30
					Ydelta_2 = 0.52 * YSa2 + 0.2
				Case 27, 28, 29, 31, 32, 33, 34, 35, 36
					Ydelta_2 = 0.26 * YSa2 + 0.6
				Case 41, 42, 43, 44, 45, 46
					Ydelta_2 = 1
			End Select
		End If
		Exit Sub
ErrHand:
		Exit Sub
	End Sub
	''' <summary>
	''' Maps a reference diameter to a class from 1 to 12. Each band excludes its lower bound and
	''' includes its upper, except the first, which starts at 5 inclusive. Example: 125 gives 3 and
	''' 125.01 gives 4.
	''' </summary>
	Public Function Cal_RefDiaRange(ByVal RefDia As Double) As Double
		On Error GoTo ErrHand
		If RefDia >= 5 And RefDia <= 20 Then
			RefDiaRange = 1
		ElseIf RefDia > 20 And RefDia <= 50 Then
			RefDiaRange = 2
		ElseIf RefDia > 50 And RefDia <= 125 Then
			RefDiaRange = 3
		ElseIf RefDia > 125 And RefDia <= 280 Then
			RefDiaRange = 4
		ElseIf RefDia > 280 And RefDia <= 560 Then
			RefDiaRange = 5
		ElseIf RefDia > 560 And RefDia <= 1000 Then
			RefDiaRange = 6
		ElseIf RefDia > 1000 And RefDia <= 1600 Then
			RefDiaRange = 7
		ElseIf RefDia > 1600 And RefDia <= 2500 Then
			RefDiaRange = 8
		ElseIf RefDia > 2500 And RefDia <= 4000 Then
			RefDiaRange = 9
		ElseIf RefDia > 4000 And RefDia <= 6000 Then
			RefDiaRange = 10
		ElseIf RefDia > 6000 And RefDia <= 8000 Then
			RefDiaRange = 11
		ElseIf RefDia > 8000 And RefDia <= 10000 Then
			RefDiaRange = 12
		End If
		' A diameter outside 5–10000 sets nothing, so the call returns whatever the shared
		' RefDiaRange held before.
		Return RefDiaRange
ErrHand:
		Exit Function
	End Function


	''' <summary>
	''' Maps a module to a class from 1 to 8 over 0.5–70, using the same band rules. Example: 3.5
	''' gives 2 and 3.6 gives 3.
	''' </summary>
	Public Function Cal_ModuleRange(ByVal RefModule As Double) As Double
		On Error GoTo ErrHand
		If RefModule >= 0.5 And RefModule <= 2 Then
			ModuleRange = 1
		ElseIf RefModule > 2 And RefModule <= 3.5 Then
			ModuleRange = 2
		ElseIf RefModule > 3.5 And RefModule <= 6 Then
			ModuleRange = 3
		ElseIf RefModule > 6 And RefModule <= 10 Then
			ModuleRange = 4
		ElseIf RefModule > 10 And RefModule <= 16 Then
			ModuleRange = 5
		ElseIf RefModule > 16 And RefModule <= 25 Then
			ModuleRange = 6
		ElseIf RefModule > 25 And RefModule <= 40 Then
			ModuleRange = 7
		ElseIf RefModule > 40 And RefModule <= 70 Then
			ModuleRange = 8
		End If
		' Out-of-range modules return the previous shared ModuleRange value.
		Return ModuleRange
ErrHand:
		Exit Function
	End Function


	''' <summary>
	''' Maps a face width to a class from 1 to 9 over 4–1000, using the same band rules. Example: 40
	''' gives 3 and 41 gives 4.
	''' </summary>
	Public Function Cal_FaceWidthRange(ByVal RefFaceWidth As Double) As Double
		On Error GoTo ErrHand
		If RefFaceWidth >= 4 And RefFaceWidth <= 10 Then
			FaceWidthRange = 1
		ElseIf RefFaceWidth > 10 And RefFaceWidth <= 20 Then
			FaceWidthRange = 2
		ElseIf RefFaceWidth > 20 And RefFaceWidth <= 40 Then
			FaceWidthRange = 3
		ElseIf RefFaceWidth > 40 And RefFaceWidth <= 80 Then
			FaceWidthRange = 4
		ElseIf RefFaceWidth > 80 And RefFaceWidth <= 160 Then
			FaceWidthRange = 5

		ElseIf RefFaceWidth > 160 And RefFaceWidth <= 250 Then
			FaceWidthRange = 6
		ElseIf RefFaceWidth > 250 And RefFaceWidth <= 400 Then
			FaceWidthRange = 7
		ElseIf RefFaceWidth > 400 And RefFaceWidth <= 650 Then
			FaceWidthRange = 8
		ElseIf RefFaceWidth > 650 And RefFaceWidth <= 1000 Then
			FaceWidthRange = 9
		End If
		' Out-of-range widths return the previous shared FaceWidthRange value.
		Return FaceWidthRange
ErrHand:
		Exit Function
	End Function


End Module
