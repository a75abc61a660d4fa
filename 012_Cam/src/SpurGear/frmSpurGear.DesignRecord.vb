Imports System.Math
Imports SEERCommon
Imports SEERModel
Imports PriteRa
Imports Microsoft.Win32
Namespace SpurGear
Partial Friend Class frmSpurGear
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Builds the saved record as "SEERSG" plus the chosen standard, then fields joined by "#ER#".
	''' seperate_Data reads each field by its position, so the order here is the file format. New
	''' fields must go at the end and be read inside a Try that supplies defaults, so older records
	''' still load.
	''' </summary>
	Private Function concat_Data() As String
		
		' Starts as Nothing but is replaced in full by the single concatenation below, so the
		' function never returns Nothing.
		Dim data As String = Nothing
		' The standard number makes the marker unique per standard. For example, stdChoosen = 1
		' gives "SEERSG1".
		Dim gearIdentifier As String = "SEERSG" & CStr(stdChoosen)
		' The text fields from position 54 on are written without escaping, so they must not
		' contain this sequence, or every later field is read one position off.
		Dim separator As String = "#ER#"
		
		' Reading must create this client with the same argument so the number conversions match.
		Dim regionalSetings_Client As New SEERReginalSetttingsClass("DTSEERV19")
		
		' Positions count the marker as 0. Fields 1 to 53 are numbers passed through the regional
		' conversion. Fields 54 to 59 are names, 60 is the helix angle, and 61 repeats Direction.
		' Fields 62 to 65 are more names, 66 and 67 are guide settings, 68 and 69 repeat the unit
		' corrections, and 70 and 71 are backlash and teeth type. Every field from 54 on except 60
		' uses only CStr, so any number among them follows the current culture's format.
		data = gearIdentifier & separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.DesiredGearRatio)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.PressureAngle)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Module_Renamed)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.CentreDistance)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Direction)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.RootFillet)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.TotalUnitCorrection)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.GearAccuracy)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.ApplicationFactor)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.MountingConstant)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Durability)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.ToothRootSurfaceFactor)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.AdvancedRoughnessFactor)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.NumberOfTeethP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.NumberOfTeethG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.MountingHoleDiameterP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.MountingHoleDiameterG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.FaceWidthP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.FaceWidthG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.UnitCorrectionP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.UnitCorrectionG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.PowerP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.PowerG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.SpeedP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.SpeedG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.TorqueP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.TorqueG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.EffeciencyP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.AdvancedSizeFactorContactP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.AdvancedSizeFactorContactG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.AdvancedSizeFactorBendingP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.AdvancedSizeFactorBendingG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Guide.GearType)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Guide.OutGeometricParameter)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Guide.StrengthCalculation)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Guide.ReachingCenterDistance)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Guide.LoadCalculation)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Guide.DistributionCorrection)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Guide.StrengthCalculation2)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.Guide.FaceWidthValues)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.PitchOfBearingP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.PitchOfBearingG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.MoveFromShaftCenterP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.MoveFromShaftCenterG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.MediumShaftDiaP)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.MediumShaftDiaG)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(mat1ID)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.ContactStress1)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.BendingStress1)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(mat2ID)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.ContactStress2)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.BendingStress2)) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(CurrentGearNumber)) &
		separator & CStr(EditToothFeatureNameP) &
		separator & CStr(EditToothPatternNameP) &
		separator & CStr(EditToothFeatureNameG) &
		separator & CStr(EditToothPatternNameG) &
		separator & CStr(EditToothCutNameG) &
		separator & CStr(AnotherEditFileName) &
		separator & regionalSetings_Client.Convert_LocalisedDecimalNumToDecimalNum(CStr(SpurGear.HelixAngle)) &
		separator & CStr(SpurGear.Direction) &
		separator & CStr(EditSimplyProtFeatureNameP) &
		separator & CStr(EditSimplyCutFeatureNameP) &
		separator & CStr(EditSimplyProtFeatureNameG) &
		separator & CStr(EditSimplyCutFeatureNameG) &
		separator & CStr(SpurGear.Guide.AssemblyRelation) &
		separator & CStr(SpurGear.Guide.AdvancedCalculations) &
		separator & CStr(SpurGear.UnitCorrectionP) &
		separator & CStr(SpurGear.UnitCorrectionG) &
		separator & CStr(SpurGear.BacklashCal) &
		separator & CStr(SpurGear.TeethType)
		
		' The record has no trailing separator, so splitting it gives 72 parts with indexes 0 to
		' 71. That is the most seperate_Data reads.
		concat_Data = data
		
	End Function
	
	''' <summary>
	''' Restores the gear from a record made by concat_Data. loadStatus is set to 2 when the marker
	''' does not match or a core field (1 to 59) cannot be read. Otherwise this method leaves it
	''' unchanged.
	''' </summary>
	Private Sub seperate_Data(ByRef originalData As String)
		
		' Any exception below ends in the outer Catch and sets loadStatus to 2. This includes one
		' from building the regional client and one from a missing or non-numeric core field.
		Try
			
			' This is only the prefix. The standard number is appended further down, before the
			' comparison.
			Dim gearIdentifier As String = "SEERSG"
			' Must match the separator in concat_Data exactly. Split treats the whole
			' four-character string as one delimiter.
			Dim separator As String = "#ER#"
			' A full record from concat_Data gives UBound 71. A record holding only the core
			' fields gives UBound 59.
			Dim GearValueList() As String = Split(originalData, separator)
			' A record without any separator, including an empty one, is skipped without setting
			' loadStatus, so it is not flagged as a mismatch.
			If UBound(GearValueList) = 0 Then Exit Sub
			' Built with the same argument as in concat_Data so that converting back restores the
			' number written. It is created only after the check for a record without separators.
			Dim regionalSetings_Client As New SEERReginalSetttingsClass("DTSEERV19")
			
			' The marker must match the current standard too. A record saved under another
			' stdChoosen is rejected.
			gearIdentifier = gearIdentifier & CStr(stdChoosen)
			
			' Fields 1 to 59 are required. A shorter record or an unconvertible number falls to
			' the outer Catch. Fields assigned before the failure keep their new values.
			If StrComp(GearValueList(0), gearIdentifier) = 0 Then
				' Numbers go through the reverse of the conversion used in concat_Data, so both
				' methods must keep using the same pair.
				SpurGear.DesiredGearRatio = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(1)))
				SpurGear.PressureAngle = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(2)))
				SpurGear.Module_Renamed = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(3)))
				SpurGear.CentreDistance = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(4)))
				' Direction is stored here as a Double from field 5. When field 61 is present it
				' replaces this value after passing through CShort, so the value kept may be
				' rounded to a whole number.
				SpurGear.Direction = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(5)))
				SpurGear.RootFillet = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(6)))
				SpurGear.TotalUnitCorrection = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(7)))
				SpurGear.GearAccuracy = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(8)))
				SpurGear.ApplicationFactor = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(9)))
				SpurGear.MountingConstant = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(10)))
				SpurGear.Durability = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(11)))
				SpurGear.ToothRootSurfaceFactor = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(12)))
				SpurGear.AdvancedRoughnessFactor = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(13)))
				' Tooth counts are parsed with CDbl like the other fields, so a fractional value
				' in the record is accepted as it stands.
				SpurGear.NumberOfTeethP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(14)))
				SpurGear.NumberOfTeethG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(15)))
				SpurGear.MountingHoleDiameterP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(16)))
				SpurGear.MountingHoleDiameterG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(17)))
				SpurGear.FaceWidthP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(18)))
				SpurGear.FaceWidthG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(19)))
				SpurGear.UnitCorrectionP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(20)))
				SpurGear.UnitCorrectionG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(21)))
				SpurGear.PowerP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(22)))
				SpurGear.PowerG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(23)))
				SpurGear.SpeedP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(24)))
				SpurGear.SpeedG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(25)))
				SpurGear.TorqueP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(26)))
				SpurGear.TorqueG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(27)))
				SpurGear.EffeciencyP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(28)))
				SpurGear.AdvancedSizeFactorContactP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(29)))
				SpurGear.AdvancedSizeFactorContactG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(30)))
				SpurGear.AdvancedSizeFactorBendingP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(31)))
				SpurGear.AdvancedSizeFactorBendingG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(32)))
				SpurGear.Guide.GearType = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(33)))
				SpurGear.Guide.OutGeometricParameter = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(34)))
				SpurGear.Guide.StrengthCalculation = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(35)))
				SpurGear.Guide.ReachingCenterDistance = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(36)))
				SpurGear.Guide.LoadCalculation = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(37)))
				SpurGear.Guide.DistributionCorrection = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(38)))
				SpurGear.Guide.StrengthCalculation2 = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(39)))
				SpurGear.Guide.FaceWidthValues = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(40)))
				SpurGear.PitchOfBearingP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(41)))
				SpurGear.PitchOfBearingG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(42)))
				SpurGear.MoveFromShaftCenterP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(43)))
				SpurGear.MoveFromShaftCenterG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(44)))
				SpurGear.MediumShaftDiaP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(45)))
				SpurGear.MediumShaftDiaG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(46)))
				' btnMaterial_Click later uses mat1ID and mat2ID as SelectedIndex of the material
				' combos. A stored index below -1 or past the end of the material list makes that
				' assignment throw.
				mat1ID = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(47)))
				SpurGear.ContactStress1 = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(48)))
				SpurGear.BendingStress1 = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(49)))
				mat2ID = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(50)))
				SpurGear.ContactStress2 = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(51)))
				SpurGear.BendingStress2 = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(52)))
				' CurrentGearNumber goes through the same numeric conversion as the gear values,
				' so field 53 must hold a number or the load fails here.
				CurrentGearNumber = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(53)))
				' The name fields 54 to 59 were written with CStr and no conversion, so they are
				' taken back as the exact text between separators. An empty name stays an empty
				' string.
				EditToothFeatureNameP = GearValueList(54)
				EditToothPatternNameP = GearValueList(55)
				EditToothFeatureNameG = GearValueList(56)
				EditToothPatternNameG = GearValueList(57)
				EditToothCutNameG = GearValueList(58)
				' Index 59 is the last required field. A record with UBound 58 fails here and
				' reaches the outer Catch with fields 1 to 58 already overwritten.
				AnotherEditFileName = GearValueList(59)
				
				' Fields 60 to 65 are absent from older records. A missing one raises an exception
				' that is handled here, not by the outer Catch, so the load still counts as
				' successful.
				Try
					' A record with UBound 59 has no index 60. This first read then raises, and
					' the Catch below supplies every default of this group.
					SpurGear.HelixAngle = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(60)))
					' This second read of Direction overrides the value taken from field 5, so
					' field 61 is the one that counts when present. If the record stops before
					' here, the Catch below restores the field 5 value.
					SpurGear.Direction = CShort(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(61)))
					' Names 62 to 65 are read as plain text, the same way as fields 54 to 59.
					EditSimplyProtFeatureNameP = GearValueList(62)
					EditSimplyCutFeatureNameP = GearValueList(63)
					EditSimplyProtFeatureNameG = GearValueList(64)
					EditSimplyCutFeatureNameG = GearValueList(65)
				Catch ex As Exception
					' The Catch resets the whole group, including fields already read. For
					' example, with UBound 62 the helix angle, Direction and field 62 are read,
					' index 63 fails, and all of them fall back to the defaults here.
					SpurGear.HelixAngle = 0
					' Field 5 was already parsed successfully above, so this conversion succeeds
					' again and cannot raise out of the Catch.
					SpurGear.Direction = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(5)))
					' The four names are cleared so that no name from an earlier load remains
					' after reading a record that lacks them.
					EditSimplyProtFeatureNameP = ""
					EditSimplyCutFeatureNameP = ""
					EditSimplyProtFeatureNameG = ""
					EditSimplyCutFeatureNameG = ""
				End Try
				
				' Fields 66 to 71 form a second, later group with the same tolerance for older
				' records.
				Try
					' Fields 66 and 67 were written with CStr and are assigned back as text, with
					' no regional conversion.
					SpurGear.Guide.AssemblyRelation = GearValueList(66)
					SpurGear.Guide.AdvancedCalculations = GearValueList(67)
					' Fields 68 and 69 repeat the unit corrections in localised text, so the
					' portable values from fields 20 and 21 are used instead.
					SpurGear.UnitCorrectionP = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(20)))
					' Fields 20 and 21 already parsed above, so these two lines cannot raise, and
					' indexes 68 and 69 are never read. This group can only fail on index 66, 67,
					' 70 or 71.
					SpurGear.UnitCorrectionG = CDbl(regionalSetings_Client.Convert_DecimalNumToLocalisedDecimalNum(GearValueList(21)))
					' Field 70 is assigned as text without conversion, like field 71 below.
					SpurGear.BacklashCal = GearValueList(70)
					SpurGear.TeethType = GearValueList(71)
				Catch ex As Exception
					' Only AssemblyRelation is reset. AdvancedCalculations, BacklashCal and
					' TeethType keep whatever they already held, whether from before this call or
					' from this pass. For example, with UBound 69 fields 66 and 67 are read and
					' index 70 fails. AssemblyRelation is then set to No even though field 66 was
					' present.
					SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.No
				End Try
				
				
			Else
				
				' The marker does not match this form's gear type and standard. No fields are
				' changed.
				loadStatus = 2
				
			End If
			
		Catch ex As Exception
			
			' A core field failed. Values already assigned in this pass are not rolled back.
			loadStatus = 2
			
		End Try
		
	End Sub
	
End Class
End Namespace
